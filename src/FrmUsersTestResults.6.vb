' Builds the statistic branches of the test-results tree from account data already loaded into
' lstClUserAttributes and ClAllFailedLogOnInformation, so those must be filled before any Insert
' method runs. The bucket methods count accounts per age range or per empty attribute and split
' each count by the UAC_02_ACCOUNTDISABLE flag. They then pass a parent node and E and D rows to
' InsertNodeInTreeViewTestResults, whose returned node becomes the parent of the next level. The
' failed-logon method also walks a year, month, day and hour hierarchy and labels each node with
' GetRiskLevel. A find box cycles the tree selection through cached matches, and every method logs
' exceptions through InsertRecords.InsertErrorLog instead of rethrowing them.
Imports FontAwesome.Sharp
Imports System.DirectoryServices
Imports System.Security.Cryptography

Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a "Failed LogOn Attempts" branch under TvParentNode. strBadPwdTimeTestID prefixes the
    ''' last-bad-password age rows, and strBadPwdCountTestID prefixes the attempt-count rows and the
    ''' whole year/month/day/hour hierarchy, all of which hang under the same branch node.
    ''' </summary>
    Public Sub InsertBadPasswordStatIntv(ByVal TvParentNode As TreeNode, ByVal strBadPwdTimeTestID As String, ByVal strBadPwdCountTestID As String)
        Try


            'Bad Password Section by Time & Password BadCount

            'T1
            Dim intBadPwdTime1DayNoEnabled As Integer = 0
            ' Each range has an Enabled and a Disabled counter, filled by one pass over
            ' lstClUserAttributes and written out as an E row and a D row.
            Dim intBadPwdTime1DayNoDisabled As Integer = 0
            'T3
            Dim intBadPwdTime3DaysNoEnabled As Integer = 0
            Dim intBadPwdTime3DaysNoDisabled As Integer = 0
            'T7
            Dim intBadPwdTime7DaysNoEnabled As Integer = 0
            ' The counter names do not match their ranges: the 3Days pair holds ages above 1 and
            ' up to 7 days, the 7Days pair holds ages above 7 and up to 30, and the 30Days pair
            ' holds ages above 30, as the branches below decide.
            Dim intBadPwdTime7DaysNoDisabled As Integer = 0
            'T30
            Dim intBadPwdTime30DaysNoEnabled As Integer = 0
            Dim intBadPwdTime30DaysNoDisabled As Integer = 0

            ' The Never pair takes every user whose BADPASSWORDTIME is not recognised as a date,
            ' including empty values.
            Dim intBadPwdTimeNeverNoEnabled As Integer = 0
            Dim intBadPwdTimeNeverNoDisabled As Integer = 0

            'Attribute : msDS-BadPasswordTime
            'Last Time user entered a wrong password
            Dim tnBadPwdTimeParentTestNode As New TreeNode
            ' The returned node is kept as the parent for every row this method adds, including
            ' the count rows and the year nodes further down.
            tnBadPwdTimeParentTestNode = InsertNodeInTreeViewTestResults(TvParentNode, strBadPwdTimeTestID & "00.00", "Failed LogOn Attempts", "A", 0)


            For Each ClassUserAttribute As ClassUserAttributes In lstClUserAttributes
                ' IsDate is checked first so that CDate below only sees text it can convert.
                ' Anything else goes to the Never counters instead of raising an error.
                If (IsDate(ClassUserAttribute.BADPASSWORDTIME) = True) Then
                    Dim intAgeIndays As Double
                    ' The age is local Now minus the stored time, so it is fractional. For
                    ' example, a bad password 36 hours ago gives TotalDays 1.5, fails the <= 1
                    ' test, and is counted in the 3Days pair.
                    Dim timeAge As TimeSpan = Now - CDate(ClassUserAttribute.BADPASSWORDTIME)
                    intAgeIndays = timeAge.TotalDays
                    ' The tests run in rising order, so the first bound that holds wins. An age of
                    ' exactly 1.0 days lands here, and a timestamp in the future gives a negative
                    ' age that also lands here.
                    If intAgeIndays <= 1 Then
                        ' Only the value 1 counts as disabled; any other flag value is counted as
                        ' enabled.
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intBadPwdTime1DayNoDisabled += 1
                        Else
                            intBadPwdTime1DayNoEnabled += 1
                        End If
                    ElseIf intAgeIndays <= 7 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intBadPwdTime3DaysNoDisabled += 1
                        Else
                            intBadPwdTime3DaysNoEnabled += 1
                        End If
                    ElseIf intAgeIndays <= 30 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intBadPwdTime7DaysNoDisabled += 1
                        Else
                            intBadPwdTime7DaysNoEnabled += 1
                        End If
                    ElseIf intAgeIndays > 30 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intBadPwdTime30DaysNoDisabled += 1
                        Else
                            intBadPwdTime30DaysNoEnabled += 1
                        End If
                    End If
                Else
                    If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                        intBadPwdTimeNeverNoDisabled += 1
                    Else
                        intBadPwdTimeNeverNoEnabled += 1
                    End If
                End If
            Next
            ' Each range produces an E row with the enabled count and a D row with the disabled
            ' count. The ID is the prefix plus a sequence number and a second part shared by the
            ' pair, so prefix P gives P01.04 and P02.04 for the one-day range.
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "01.04", "<= 1 day", "E", intBadPwdTime1DayNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "02.04", "<= 1 day", "D", intBadPwdTime1DayNoDisabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "03.04", "> 1 day And <= 7 days", "E", intBadPwdTime3DaysNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "04.04", "> 1 day And <= 7 days", "D", intBadPwdTime3DaysNoDisabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "05.03", "> 7 days And <= 30 days", "E", intBadPwdTime7DaysNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "06.03", "> 7 days And <= 30 days", "D", intBadPwdTime7DaysNoDisabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "07.02", "> 30 days", "E", intBadPwdTime30DaysNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "08.02", "> 30 days", "D", intBadPwdTime30DaysNoDisabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "09.01", "Never", "E", intBadPwdTimeNeverNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdTimeTestID & "10.01", "Never", "D", intBadPwdTimeNeverNoDisabled)

            'BadPwdCount
            Dim intBadPwdCountTotalNoEnabled As Integer = 0
            Dim intBadPwdCountTotalNoDisabled As Integer = 0

            For Each UserAttribute As ClassUserAttributes In lstClUserAttributes
                ' Only positive counts are included, so users with a zero count never appear in
                ' these totals whatever their flag.
                If UserAttribute.BADPWDCOUNT > 0 Then
                    If (UserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                        intBadPwdCountTotalNoDisabled += 1
                    Else
                        intBadPwdCountTotalNoEnabled += 1
                    End If
                End If
            Next

            ' These rows use strBadPwdCountTestID for their IDs but are attached to the time
            ' branch node, not to TvParentNode.
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdCountTestID & "01.05", "Number of Attempts", "E", intBadPwdCountTotalNoEnabled)
            InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdCountTestID & "02.05", "Number of Attempts", "D", intBadPwdCountTotalNoDisabled)
            ' The variable is overwritten before each node at every level, so it always holds the
            ' level just computed.
            Dim strRiskLevel As String
            'FailedLogOn by Time Available Day for only


            For Each ClassFailedLogOnByYear As ClassFailedLogOnByYear In ClAllFailedLogOnInformation.lstClFailedLogOnByYear

                ' GetRiskLevel receives the total number of accounts with failed logons, the
                ' number of years, and this year's count. The string it returns becomes the part
                ' of the node ID after the dot.
                strRiskLevel = GetRiskLevel(ClAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog, ClAllFailedLogOnInformation.NumberOfYears, ClassFailedLogOnByYear.intNumberOfAccounts)
                Dim tnYearsParentTestNode As New TreeNode
                ' Year IDs are prefix & "03" & year key & "." & risk; key K with risk R gives
                ' prefix03K.R. The display text is FailedLogOn_Year and the fourth argument is "By
                ' Year" instead of E or D.
                tnYearsParentTestNode = InsertNodeInTreeViewTestResults(tnBadPwdTimeParentTestNode, strBadPwdCountTestID & "03" & ClassFailedLogOnByYear.FailedLogOnByYear & "." & strRiskLevel, ClassFailedLogOnByYear.FailedLogOn_Year, "By Year", ClassFailedLogOnByYear.intNumberOfAccounts)


                Dim lstClFailedLogOnByYearMonth As New List(Of ClassFailedLogOnByYearMonth)
                ' Months are linked to their year by matching FailedLogOnByYear keys. FindAll
                ' scans the whole month list once for each year, and an empty result simply adds
                ' no month nodes.
                lstClFailedLogOnByYearMonth = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonth.FindAll(Function(t) t.FailedLogOnByYear = ClassFailedLogOnByYear.FailedLogOnByYear)
                For Each ClassFailedLogOnByYearMonth As ClassFailedLogOnByYearMonth In lstClFailedLogOnByYearMonth
                    ' The second argument is now NumberOfMonths, so each level's risk is judged
                    ' against the number of periods of that level, not years.
                    strRiskLevel = GetRiskLevel(ClAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog, ClAllFailedLogOnInformation.NumberOfMonths, ClassFailedLogOnByYearMonth.intNumberOfAccounts)
                    Dim tnMonthsParentTestNode As New TreeNode
                    tnMonthsParentTestNode = InsertNodeInTreeViewTestResults(tnYearsParentTestNode, strBadPwdCountTestID & "03" & ClassFailedLogOnByYearMonth.FailedLogOnByYearMonth & "." & strRiskLevel, ClassFailedLogOnByYearMonth.FailedLogOn_Month, "Month", ClassFailedLogOnByYearMonth.intNumberOfAccounts)


                    Dim lstClFailedLogOnByYearMonthDay As New List(Of ClassFailedLogOnByYearMonthDay)
                    ' Days are selected by the year-month key of the current month. The keys must
                    ' agree across the lists, or days are silently dropped from the tree.
                    lstClFailedLogOnByYearMonthDay = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDay.FindAll(Function(t) t.FailedLogOnByYearMonth = ClassFailedLogOnByYearMonth.FailedLogOnByYearMonth)
                    For Each ClassFailedLogOnByYearMonthDay As ClassFailedLogOnByYearMonthDay In lstClFailedLogOnByYearMonthDay
                        ' The risk for a day uses NumberOfDays with the same overall total of
                        ' accounts as the higher levels.
                        strRiskLevel = GetRiskLevel(ClAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog, ClAllFailedLogOnInformation.NumberOfDays, ClassFailedLogOnByYearMonthDay.intNumberOfAccounts)
                        Dim tnDaysParentTestNode As New TreeNode
                        tnDaysParentTestNode = InsertNodeInTreeViewTestResults(tnMonthsParentTestNode, strBadPwdCountTestID & "03" & ClassFailedLogOnByYearMonthDay.FailedLogOnByYearMonthDay & "." & strRiskLevel, ClassFailedLogOnByYearMonthDay.FailedLogOn_Day, "Day", ClassFailedLogOnByYearMonthDay.intNumberOfAccounts)

                        Dim lstClFailedLogOnByYearMonthDayHour As New List(Of ClassFailedLogOnByYearMonthDayHour)
                        ' Hours are matched on the year-month-day key of the enclosing day node.
                        lstClFailedLogOnByYearMonthDayHour = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDayHour.FindAll(Function(t) t.FailedLogOnByYearMonthDay = ClassFailedLogOnByYearMonthDay.FailedLogOnByYearMonthDay)
                        For Each ClassFailedLogOnByYearMonthDayHour As ClassFailedLogOnByYearMonthDayHour In lstClFailedLogOnByYearMonthDayHour
                            strRiskLevel = GetRiskLevel(ClAllFailedLogOnInformation.TotalNumberOfAccountsWithFailedLog, ClAllFailedLogOnInformation.NumberOfHours, ClassFailedLogOnByYearMonthDayHour.intNumberOfAccounts)
                            ' Hour nodes are leaves, so the returned node is not kept.
                            InsertNodeInTreeViewTestResults(tnDaysParentTestNode, strBadPwdCountTestID & "03" & ClassFailedLogOnByYearMonthDayHour.FailedLogOnByYearMonthDayHour & "." & strRiskLevel, ClassFailedLogOnByYearMonthDayHour.FailedLogOn_Hour, "Hour", ClassFailedLogOnByYearMonthDayHour.intNumberOfAccounts)

                        Next
                    Next
                Next
            Next


        Catch ex As Exception
            ' Nodes inserted before an exception stay in the tree, so a failure can leave this
            ' branch partly built.
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Adds an "Unfilled User Attributes" branch that counts, per attribute, the users whose value
    ''' is empty, split by the disable flag. One user can raise several counters in the same pass.
    ''' </summary>
    Public Sub InsertUnfilledUserAttributesStatIntv(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        Try


            ' The counters are declared without As and take their type from the literal 0 by local
            ' type inference.
            Dim intEnabledNotFilledCN = 0
            Dim intDisabledNotFilledCN = 0
            Dim intEnabledNotFilledDisplayName = 0
            Dim intDisabledNotFilledDisplayName = 0
            Dim intEnabledNotFilledName = 0
            Dim intDisabledNotFilledName = 0
            Dim intEnabledNotFilledObjectCategory = 0
            Dim intDisabledNotFilledObjectCategory = 0
            Dim intEnabledNotFilledObjectClass = 0
            Dim intDisabledNotFilledObjectClass = 0
            Dim intEnabledNotFilledObjectSID = 0
            Dim intDisabledNotFilledObjectSID = 0
            Dim intEnabledNotFilledPrimaryGroupID = 0
            Dim intDisabledNotFilledPrimaryGroupID = 0
            Dim intEnabledNotFilledSAMAccountName = 0
            Dim intDisabledNotFilledSAMAccountName = 0
            Dim intEnabledNotFilledSAMAccountType = 0
            Dim intDisabledNotFilledSAMAccountType = 0
            Dim intEnabledNotFilledUACAccountControl = 0
            Dim intDisabledNotFilledUACAccountControl = 0
            Dim intEnabledNotFilledUserPrincipalName = 0
            Dim intDisabledNotFilledUserPrincipalName = 0



            For Each objClUser As ClassUserAttributes In lstClUserAttributes
                ' An empty string counts as unfilled. If one of these properties holds Nothing,
                ' reading Length throws, the Catch logs it, and because the rows are added only
                ' after the loop, none of this branch appears.
                If objClUser.CN.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledCN += 1
                    Else
                        intEnabledNotFilledCN += 1
                    End If
                End If

                ' Each attribute has its own If, so a user missing DisplayName and Name is counted
                ' under both.
                If objClUser.DISPLAYNAME.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledDisplayName += 1
                    Else
                        intEnabledNotFilledDisplayName += 1
                    End If
                End If

                If objClUser.NAME.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledName += 1
                    Else
                        intEnabledNotFilledName += 1
                    End If
                End If
                If objClUser.OBJECTCATEGORY.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledObjectCategory += 1
                    Else
                        intEnabledNotFilledObjectCategory += 1
                    End If
                End If

                If objClUser.OBJECTCLASS.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledObjectClass += 1
                    Else
                        intEnabledNotFilledObjectClass += 1
                    End If
                End If
                ' OBJECTSID is tested by Length like the text attributes, so only a zero-length
                ' value counts as unfilled.
                If objClUser.OBJECTSID.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledObjectSID += 1
                    Else
                        intEnabledNotFilledObjectSID += 1
                    End If
                End If
                If objClUser.PRIMARYGROUPID.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledPrimaryGroupID += 1
                    Else
                        intEnabledNotFilledPrimaryGroupID += 1
                    End If
                End If
                If objClUser.SAMACCOUNTNAME.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledSAMAccountName += 1
                    Else
                        intEnabledNotFilledSAMAccountName += 1
                    End If
                End If
                If objClUser.SAMACCOUNTTYPE.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledSAMAccountType += 1
                    Else
                        intEnabledNotFilledSAMAccountType += 1
                    End If
                End If
                ' UserAccountControl is numeric here, so zero stands for unfilled instead of an
                ' empty string. A zero value still goes through the disable flag test.
                If objClUser.USERACCOUNTCONTROL = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledUACAccountControl += 1
                    Else
                        intEnabledNotFilledUACAccountControl += 1
                    End If
                End If
                If objClUser.USERPRINCIPALNAME.Length = 0 Then
                    If (objClUser.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledNotFilledUserPrincipalName += 1
                    Else
                        intEnabledNotFilledUserPrincipalName += 1
                    End If
                End If
            Next
            Dim tnUnfilledUserAttributesParentTestNode As New TreeNode
            ' The IDs in this branch have three dot-separated parts, unlike the two-part IDs of
            ' the other branches.
            tnUnfilledUserAttributesParentTestNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00.00", "Unfilled User Attributes", "A", 0)
            ' Rows come in E/D pairs per attribute. The middle part runs 01 to 22 in insertion
            ' order, and the first and last parts are given per attribute exactly as written here.
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.01.02", "CN", "E", intEnabledNotFilledCN)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.02.02", "CN", "D", intDisabledNotFilledCN)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.03.03", "DisplayName", "E", intEnabledNotFilledDisplayName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.04.03", "DisplayName", "D", intDisabledNotFilledDisplayName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.05.02", "Name", "E", intEnabledNotFilledName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "01.06.02", "Name", "D", intDisabledNotFilledName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.07.03", "ObjectCategory", "E", intEnabledNotFilledObjectCategory)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.08.03", "ObjectCategory", "D", intDisabledNotFilledObjectCategory)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.09.03", "ObjectClass", "E", intEnabledNotFilledObjectClass)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.10.03", "ObjectClass", "D", intDisabledNotFilledObjectClass)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "04.11.04", "ObjectSID", "E", intEnabledNotFilledObjectSID)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "04.12.04", "ObjectSID", "D", intDisabledNotFilledObjectSID)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "04.13.04", "PrimaryGroupID", "E", intEnabledNotFilledPrimaryGroupID)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "04.14.04", "PrimaryGroupID", "D", intDisabledNotFilledPrimaryGroupID)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "03.15.04", "SAMAccountName", "E", intEnabledNotFilledSAMAccountName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "03.16.04", "SAMAccountName", "D", intDisabledNotFilledSAMAccountName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.17.02", "SAMAccountType", "E", intEnabledNotFilledSAMAccountType)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "02.18.02", "SAMAccountType", "D", intDisabledNotFilledSAMAccountType)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "05.19.05", "UserAccountControl", "E", intEnabledNotFilledUACAccountControl)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "05.20.05", "UserAccountControl", "D", intDisabledNotFilledUACAccountControl)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "03.21.03", "UserPrincipalName", "E", intEnabledNotFilledUserPrincipalName)
            InsertNodeInTreeViewTestResults(tnUnfilledUserAttributesParentTestNode, strTestID & "03.22.03", "UserPrincipalName", "D", intDisabledNotFilledUserPrincipalName)


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub


    ''' <summary>
    ''' Adds a "Created" branch counting users by the age of WHENCREATED in ranges up to 1, 7, 30,
    ''' 90 and 180 days, above 180 days, and not set. Each range is split into enabled and disabled
    ''' rows.
    ''' </summary>
    Public Sub InsertUsersWhenCreatedStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        Try


            ' The Of1Day through Of180Days pairs hold ages above the previous bound and up to the
            ' named one, as the labels written below state.
            Dim intEnabledOf1DayCreated = 0
            Dim intDisabledOf1DayCreated = 0

            Dim intEnabledOf7DaysCreated = 0
            Dim intDisabledOf7DaysCreated = 0

            Dim intEnabledOf30DaysCreated = 0
            Dim intDisabledOf30DaysCreated = 0

            Dim intEnabledOf90DaysCreated = 0
            Dim intDisabledOf90DaysCreated = 0

            Dim intEnabledOf180DaysCreated = 0
            Dim intDisabledOf180DaysCreated = 0

            Dim intEnabledOfMoreDaysCreated = 0
            Dim intDisabledOfMoreDaysCreated = 0

            Dim intEnabledOfNeverCreated = 0
            Dim intDisabledOfNeverCreated = 0

            For Each ClassUserAttribute As ClassUserAttributes In lstClUserAttributes
                ' A value that IsDate rejects, empty or malformed, is counted as "Attribute Not
                ' Set" instead of raising an error.
                If (IsDate(ClassUserAttribute.WHENCREATED) = True) Then
                    Dim intAgeIndays As Double
                    ' For example, an account created 45 days ago gives TotalDays of about 45. It
                    ' fails the 1, 7 and 30 tests, passes <= 90, and is counted in the Of90Days
                    ' pair shown as "> 30 days and <= 90 days".
                    Dim timeAge As TimeSpan = Now - CDate(ClassUserAttribute.WHENCREATED)
                    intAgeIndays = timeAge.TotalDays
                    ' A creation time later than Now yields a negative age and is counted in the
                    ' one-day range.
                    If intAgeIndays <= 1 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf1DayCreated += 1
                        Else
                            intEnabledOf1DayCreated += 1
                        End If
                    ElseIf intAgeIndays <= 7 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf7DaysCreated += 1
                        Else
                            intEnabledOf7DaysCreated += 1
                        End If
                    ElseIf intAgeIndays <= 30 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf30DaysCreated += 1
                        Else
                            intEnabledOf30DaysCreated += 1
                        End If
                    ElseIf intAgeIndays <= 90 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf90DaysCreated += 1
                        Else
                            intEnabledOf90DaysCreated += 1
                        End If
                    ElseIf intAgeIndays <= 180 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf180DaysCreated += 1
                        Else
                            intEnabledOf180DaysCreated += 1
                        End If
                    ElseIf intAgeIndays > 180 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOfMoreDaysCreated += 1
                        Else
                            intEnabledOfMoreDaysCreated += 1
                        End If
                    End If

                Else
                    ' These counters feed the "Attribute Not Set" rows.
                    If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledOfNeverCreated += 1
                    Else
                        intEnabledOfNeverCreated += 1
                    End If
                End If
            Next

            Dim tnWhenCreatedParentTestNode As New TreeNode
            ' The parent ID ends in "00.00", and its returned node parents all fourteen rows.
            tnWhenCreatedParentTestNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Created", "A", 0)
            ' The sequence numbers 01 to 14 alternate E and D. The second part is given per pair
            ' as written, and the range text here must match the bounds tested in the loop.
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "01.02", "<= 1 day", "E", intEnabledOf1DayCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "02.02", "<= 1 day", "D", intDisabledOf1DayCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "03.02", "> 1 day and <= 7 days", "E", intEnabledOf7DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "04.02", "> 1 day and <= 7 days", "D", intDisabledOf7DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "05.01", "> 7 days and <= 30 days", "E", intEnabledOf30DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "06.01", "> 7 days and <= 30 days", "D", intDisabledOf30DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "07.01", "> 30 days and <= 90 days", "E", intEnabledOf90DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "08.01", "> 30 days and <= 90 days", "D", intDisabledOf90DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "09.01", "> 90 days and <= 180 days", "E", intEnabledOf180DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "10.01", "> 90 days and <= 180 days", "D", intDisabledOf180DaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "11.01", "> 180 days", "E", intEnabledOfMoreDaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "12.01", "> 180 days", "D", intDisabledOfMoreDaysCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "13.03", "Attribute Not Set", "E", intEnabledOfNeverCreated)
            InsertNodeInTreeViewTestResults(tnWhenCreatedParentTestNode, strTestID & "14.03", "Attribute Not Set", "D", intDisabledOfNeverCreated)


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same ranges and ID layout as InsertUsersWhenCreatedStatInTV but reads
    ''' WHENCHANGED and labels its parent "Changed". A change to the ranges must be made in both
    ''' methods and in their labels.
    ''' </summary>
    Public Sub InsertUsersWhenChangedStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        Try


            Dim intEnabledOf1DayChanged = 0
            Dim intDisabledOf1DayChanged = 0

            Dim intEnabledOf7DaysChanged = 0
            Dim intDisabledOf7DaysChanged = 0

            Dim intEnabledOf30DaysChanged = 0
            Dim intDisabledOf30DaysChanged = 0

            Dim intEnabledOf90DaysChanged = 0
            Dim intDisabledOf90DaysChanged = 0

            Dim intEnabledOf180DaysChanged = 0
            Dim intDisabledOf180DaysChanged = 0

            Dim intEnabledOfMoreDaysChanged = 0
            Dim intDisabledOfMoreDaysChanged = 0

            Dim intEnabledOfNeverChanged = 0
            Dim intDisabledOfNeverChanged = 0

            For Each ClassUserAttribute As ClassUserAttributes In lstClUserAttributes
                ' Values that do not convert to a date are counted under "Attribute Not Set".
                If (IsDate(ClassUserAttribute.WHENCHANGED) = True) Then
                    Dim intAgeIndays As Double
                    ' For example, a change 200 days ago gives TotalDays of about 200. That passes
                    ' none of the bounds up to 180 and lands in the OfMoreDays pair shown as ">
                    ' 180 days".
                    Dim timeAge As TimeSpan = Now - CDate(ClassUserAttribute.WHENCHANGED)
                    intAgeIndays = timeAge.TotalDays
                    ' A change time in the future gives a negative age and is counted here.
                    If intAgeIndays <= 1 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf1DayChanged += 1
                        Else
                            intEnabledOf1DayChanged += 1
                        End If
                    ElseIf intAgeIndays <= 7 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf7DaysChanged += 1
                        Else
                            intEnabledOf7DaysChanged += 1
                        End If
                    ElseIf intAgeIndays <= 30 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf30DaysChanged += 1
                        Else
                            intEnabledOf30DaysChanged += 1
                        End If
                    ElseIf intAgeIndays <= 90 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf90DaysChanged += 1
                        Else
                            intEnabledOf90DaysChanged += 1
                        End If
                    ElseIf intAgeIndays <= 180 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOf180DaysChanged += 1
                        Else
                            intEnabledOf180DaysChanged += 1
                        End If
                    ElseIf intAgeIndays > 180 Then
                        If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                            intDisabledOfMoreDaysChanged += 1
                        Else
                            intEnabledOfMoreDaysChanged += 1
                        End If
                    End If

                Else
                    If (ClassUserAttribute.UAC_02_ACCOUNTDISABLE = 1) Then
                        intDisabledOfNeverChanged += 1
                    Else
                        intEnabledOfNeverChanged += 1
                    End If
                End If
            Next

            Dim tnWhenChangedParentTestNode As New TreeNode
            ' All rows of this branch are attached to the node returned here.
            tnWhenChangedParentTestNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Changed", "A", 0)
            ' The IDs and texts repeat the created branch, so the prefix passed in strTestID is
            ' what separates the two branches.
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "01.02", "<= 1 day", "E", intEnabledOf1DayChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "02.02", "<= 1 day", "D", intDisabledOf1DayChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "03.02", "> 1 day and <= 7 days", "E", intEnabledOf7DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "04.02", "> 1 day and <= 7 days", "D", intDisabledOf7DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "05.01", "> 7 days and <= 30 days", "E", intEnabledOf30DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "06.01", "> 7 days and <= 30 days", "D", intDisabledOf30DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "07.01", "> 30 days and <= 90 days", "E", intEnabledOf90DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "08.01", "> 30 days and <= 90 days", "D", intDisabledOf90DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "09.01", "> 90 days and <= 180 days", "E", intEnabledOf180DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "10.01", "> 90 days and <= 180 days", "D", intDisabledOf180DaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "11.01", "> 180 days", "E", intEnabledOfMoreDaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "12.01", "> 180 days", "D", intDisabledOfMoreDaysChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "13.03", "Attribute Not Set", "E", intEnabledOfNeverChanged)
            InsertNodeInTreeViewTestResults(tnWhenChangedParentTestNode, strTestID & "14.03", "Attribute Not Set", "D", intDisabledOfNeverChanged)


        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the position of a property name in the first entry of
    ''' lstADObjectPropertiesValuesMatrix, which this lookup treats as the header. The name is
    ''' upper-cased, so the header must hold upper-case names for a match. The result stays -1 when
    ''' the lookup throws, for example on an empty matrix.
    ''' </summary>
    Public Function GetPropToCounter(ByVal strNameOfPropToCounter As String) As Integer
        GetPropToCounter = -1
        Try


            ' IndexOf supplies the result directly, so a name that is not found also comes back as
            ' -1 from the lookup itself.
            GetPropToCounter = lstADObjectPropertiesValuesMatrix.Item(0).IndexOf(strNameOfPropToCounter.ToUpper)

        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Function", ex)
        End Try
    End Function

    ''' <summary>
    ''' Every edit runs a search. Because the new text differs from the previous search, this always
    ''' restarts at the first match.
    ''' </summary>
    Private Sub TxtBoxTextToFind_TextChanged(sender As Object, e As EventArgs) Handles TxtBoxTextToFind.TextChanged
        Try
            ExecuteTvFind()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Enter repeats the search with unchanged text, which steps to the next match instead of
    ''' searching again.
    ''' </summary>
    Private Sub TxtBoxTextToFind_KeyDown(sender As Object, e As KeyEventArgs) Handles TxtBoxTextToFind.KeyDown
        Try


            If e.KeyCode = Keys.Enter Then
                ExecuteTvFind()
                ' Handled and SuppressKeyPress stop the Enter key from being passed on to the text
                ' box once the find has run.
                e.Handled = True
                e.SuppressKeyPress = True
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Keeps its state across calls in strPreviousTextToSearch, LstNodesThatMatch and
    ''' intFoundTreeNodeIndex. This lets the same text cycle through results while new text starts a
    ''' fresh search.
    ''' </summary>
    Private Sub ExecuteTvFind()
        Try


            ' The text is upper-cased before comparing, so changing only letter case counts as the
            ' same search and steps to the next match.
            strCurrentTextToSearch = TxtBoxTextToFind.Text.ToUpper

            ' A fresh search runs when the text changed or nothing was found last time. Retyping
            ' text that had no match therefore searches again instead of stepping through an empty
            ' list.
            If strCurrentTextToSearch <> strPreviousTextToSearch Or LstNodesThatMatch.Count = 0 Then
                LstNodesThatMatch.Clear()
                ' The index is reset so the first match of a new search is selected.
                intFoundTreeNodeIndex = 0

                ' SearchTheTreeView gets the upper-cased text, and its result replaces the cached
                ' match list.
                LstNodesThatMatch = SearchTheTreeView(TvTestResults, TxtBoxTextToFind.Text.ToUpper)
                If LstNodesThatMatch.Count > 0 Then
                    ' A white background marks a search with results, and the pink one below marks
                    ' a search with none.
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 255, 255)
                    ' Selecting a node in the tree brings the first match into view as the current
                    ' selection.
                    TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)
                Else
                    TxtBoxTextToFind.BackColor = Color.FromArgb(255, 192, 192)
                End If
                ' The previous text is stored even when nothing matched, but the empty list still
                ' forces a new search on the next call.
                strPreviousTextToSearch = strCurrentTextToSearch
            Else
                ' The index wraps to the start after the last match. With 3 matches, successive
                ' Enter presses select indexes 1, 2, 0, 1 and so on.
                If intFoundTreeNodeIndex < LstNodesThatMatch.Count - 1 Then
                    intFoundTreeNodeIndex += 1
                Else
                    intFoundTreeNodeIndex = 0
                End If
                TvTestResults.SelectedNode = LstNodesThatMatch(intFoundTreeNodeIndex)
            End If
        Catch ex As Exception
            ' Exceptions from searching or selecting are logged and the selection is left as it
            ' was.
            InsertRecords.InsertErrorLog(Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try

    End Sub


End Class
