' Partial form code that summarises the user accounts in lstClUserAttributes into count nodes of a
' results TreeView, one public method per statistic: last logon age, logon-hour restriction,
' password expiry, and password age. Each method makes one pass over the same shared list and
' sorts every user into counters, split by whether UAC_02_ACCOUNTDISABLE equals 1 ("D") or not
' ("E"). After the pass it adds an "A" header node with count 0 under the given parent, then one
' child per counter through InsertNodeInTreeViewTestResults, with IDs built from strTestID plus a
' fixed "NN.MM" suffix. An empty list still produces every node, each with a count of 0, and any
' exception is logged through InsertErrorLog instead of being raised to the caller.
Partial Public Class FrmUsersTestResults
    Inherits Form
    'All users
    '---------------------------------------------------------------------------------------------------
    '   This Block of code is dedicated to inserting the result as nodes in the TreeView
    '   - InsertLastLogonStatInTV
    '   - InsertLogOnHoursStatInTV
    '---------------------------------------------------------------------------------------------------
    Public Sub InsertLastLogonStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        ' All node inserts come after the loop, so an exception while counting, such as
        ' Convert.ToDateTime rejecting a text that is neither "0" nor empty, skips every insert
        ' and this test adds no nodes at all.
        Try
            ' Counters come in E/D pairs, one pair per age bucket plus a "Never" pair. E counts
            ' users whose disable flag is not 1, and D counts users whose flag is exactly 1.
            Dim intELast1daysCount As Integer = 0
            Dim intDLast1daysCount As Integer = 0
            Dim intELast7daysCount As Integer = 0
            Dim intDLast7daysCount As Integer = 0
            Dim intELast15daysCount As Integer = 0
            Dim intDLast15daysCount As Integer = 0
            Dim intELast30daysCount As Integer = 0
            Dim intDLast30daysCount As Integer = 0
            Dim intELast90daysCount As Integer = 0
            Dim intDLast90daysCount As Integer = 0
            Dim intELast180daysCount As Integer = 0
            Dim intDLast180daysCount As Integer = 0
            Dim intEMore180daysCount As Integer = 0
            Dim intDMore180daysCount As Integer = 0
            Dim intENeverCount As Integer = 0
            Dim intDNeverCount As Integer = 0

            Dim NewNode As TreeNode
            ' Each user adds to exactly one counter: either a Never counter, or one of the age
            ' buckets picked from the most recent of its two logon values.
            For Each ClAttribute As PublicVariables.ClassUserAttributes In lstClUserAttributes
                'Check Last LogOn value
                Dim BoLastLogOnDefined As Boolean = True
                ' Both flags start True and are cleared only by the checks below. VB string
                ' equality treats Nothing like "", so a Nothing value also counts as not defined.
                Dim BoLastLogOnTimeStampDefined As Boolean = True
                Dim BoLastLogOnParsed As Boolean = False

                ' "0" and the empty string are the only values treated as missing. Any other text
                ' is later passed to Convert.ToDateTime.
                If ClAttribute.LASTLOGON = "0" Or ClAttribute.LASTLOGON = "" Then
                    BoLastLogOnDefined = False
                End If

                If ClAttribute.LASTLOGONTIMESTAMP = "0" Or ClAttribute.LASTLOGONTIMESTAMP = "" Then
                    BoLastLogOnTimeStampDefined = False
                End If
                'Select most recent value
                Dim strMostRecentDateTimeValue As Date
                ' When both values are present the later date wins. For example, LASTLOGON 3 days
                ' ago and LASTLOGONTIMESTAMP 10 days ago gives 3 days, which lands in the "> 1 day
                ' And <= 7 days" bucket.
                If BoLastLogOnDefined And BoLastLogOnTimeStampDefined Then

                    ' Each string is converted again on every use, so both values must parse as
                    ' dates in the current culture.
                    If Convert.ToDateTime(ClAttribute.LASTLOGON) > Convert.ToDateTime(ClAttribute.LASTLOGONTIMESTAMP) Then
                        'Current LastLogOn value is more recent.
                        strMostRecentDateTimeValue = Convert.ToDateTime(ClAttribute.LASTLOGON)
                    Else
                        'Current LastLogOnTimeStamp value is more recent.
                        strMostRecentDateTimeValue = Convert.ToDateTime(ClAttribute.LASTLOGONTIMESTAMP)
                    End If

                ElseIf BoLastLogOnDefined Then
                    ' Only LASTLOGON is usable here, so it is used as is.
                    strMostRecentDateTimeValue = Convert.ToDateTime(ClAttribute.LASTLOGON)
                ElseIf BoLastLogOnTimeStampDefined Then
                    ' Only LASTLOGONTIMESTAMP is usable here, so it is used as is.
                    strMostRecentDateTimeValue = Convert.ToDateTime(ClAttribute.LASTLOGONTIMESTAMP)
                Else
                    ' Despite its name, this flag is set only when neither attribute holds a
                    ' value, and it routes the user to the Never counters instead of the day
                    ' buckets.
                    BoLastLogOnParsed = True
                End If

                If BoLastLogOnParsed Then
                    ' Only the value 1 marks an account as disabled. Every other value, including
                    ' 0, is counted as enabled.
                    If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                        intDNeverCount += 1
                    Else

                        ' Enabled account with no recorded logon.
                        intENeverCount += 1
                    End If
                Else
                    'Last Logon is defined. Calculating the number of days passed since last ADDS object logon
                    Dim intDaysTotal As TimeSpan = DateTime.Now - strMostRecentDateTimeValue
                    ' TotalDays is fractional. A logon 36 hours ago gives 1.5, which falls in the
                    ' 7-day bucket. A date in the future gives a negative value and falls in the
                    ' "<= 1 days" bucket.
                    Dim dblDaysCount As Double = intDaysTotal.TotalDays

                    ' Upper bounds are inclusive and tested from smallest to largest, so the first
                    ' match wins. Exactly 7.0 days counts in the "<= 7" bucket, not the 15-day
                    ' one.
                    If dblDaysCount <= 1 Then
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, last logon within the past day.
                            intDLast1daysCount += 1
                        Else
                            intELast1daysCount += 1
                        End If

                    ElseIf dblDaysCount <= 7 Then
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, more than 1 and up to 7 days.
                            intDLast7daysCount += 1
                        Else
                            intELast7daysCount += 1
                        End If

                    ElseIf dblDaysCount <= 15 Then

                        ' More than 7 and up to 15 days.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDLast15daysCount += 1
                        Else
                            intELast15daysCount += 1
                        End If

                    ElseIf dblDaysCount <= 30 Then
                        ' More than 15 and up to 30 days.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDLast30daysCount += 1
                        Else
                            intELast30daysCount += 1
                        End If

                    ElseIf dblDaysCount <= 90 Then
                        ' More than 30 and up to 90 days.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDLast90daysCount += 1
                        Else
                            intELast90daysCount += 1
                        End If

                    ElseIf dblDaysCount <= 180 Then
                        ' More than 90 and up to 180 days.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDLast180daysCount += 1
                        Else
                            intELast180daysCount += 1
                        End If

                    ElseIf dblDaysCount > 180 Then
                        ' All lower values matched earlier branches, so every defined date above
                        ' 180 ends up here and none is left uncounted.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDMore180daysCount += 1
                        Else
                            intEMore180daysCount += 1
                        End If
                    End If
                End If
            Next
            ' The returned header node becomes the parent of all sixteen children. Each E row is
            ' followed by its D row with the same label, and only the letter and the count differ.
            NewNode = New TreeNode
            NewNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Last LogOn", "A", 0)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "01.01", "<= 1 days", "E", intELast1daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "02.01", "<= 1 days", "D", intDLast1daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "03.01", "> 1 day And <= 7 days", "E", intELast7daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "04.01", "> 1 day And <= 7 days", "D", intDLast7daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "05.01", "> 7 days And <= 15 days", "E", intELast15daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "06.01", "> 7 days And <= 15 days", "D", intDLast15daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "07.02", "> 15 days And <= 30 days", "E", intELast30daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "08.01", "> 15 days And <= 30 days", "D", intDLast30daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "09.03", "> 30 days And <= 90 days", "E", intELast90daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "10.01", "> 30 days And <= 90 days", "D", intDLast90daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "11.03", "> 90 days And <= 180 days", "E", intELast180daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "12.01", "> 90 days And <= 180 days", "D", intDLast180daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "13.04", "> 180 days", "E", intEMore180daysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "14.01", "> 180 days", "D", intDMore180daysCount)
            ' The Never rows hold the users for whom neither logon attribute had a value.
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "15.05", "Never", "E", intENeverCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "16.01", "Never", "D", intDNeverCount)

        Catch ex As Exception
            'Record the error message 
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------
    '   This Block of code is dedicated to inserting the result as nodes in the TreeView
    '   - InsertLogOnHoursStatInTV
    '---------------------------------------------------------------------------------------------------
    Public Sub InsertLogOnHoursStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        Try
            ' Three categories, each with an E/D pair: restricted hours, the all-F value, and no
            ' value.
            Dim intERestrictedCount As Integer = 0
            Dim intDRestrictedCount As Integer = 0
            Dim intENotRestrictedCount As Integer = 0
            Dim intDNotRestrictedCount As Integer = 0
            Dim intENotDefinedCount As Integer = 0
            Dim intDNotDefinedCount As Integer = 0
            'List all users attributes
            Dim NewNode As TreeNode
            ' Each user lands in exactly one of the six counters.
            For Each ClAttribute As PublicVariables.ClassUserAttributes In lstClUserAttributes

                ' "0" or a zero-length string means the attribute is not defined. Or evaluates
                ' both sides, so Length is read even when the value is "0".
                If ClAttribute.LOGONHOURS = "0" Or ClAttribute.LOGONHOURS.Length = 0 Then
                    If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                        ' Account is disabled
                        intDNotDefinedCount += 1
                    Else
                        ' Enabled account with no LOGONHOURS value.
                        intENotDefinedCount += 1
                    End If
                Else
                    ' The value is trimmed and upper-cased before it is compared with the all-F
                    ' literal, so surrounding spaces or lowercase letters still match. Only that
                    ' exact literal counts as Not Restricted, and any other defined value counts
                    ' as Restricted.
                    If ClAttribute.LOGONHOURS.Trim.ToUpper = "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" Then
                        'LogonHours Set To Always
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Account is disabled
                            intDNotRestrictedCount += 1
                        Else
                            ' Enabled account whose value matched the all-F literal.
                            intENotRestrictedCount += 1
                        End If
                    Else
                        'LogonHours Restricted
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Account is disabled
                            intDRestrictedCount += 1
                        Else
                            ' Enabled account with any other defined value.
                            intERestrictedCount += 1
                        End If
                    End If
                End If
            Next
            NewNode = New TreeNode
            ' Header and six children, in the same order as the counters: Restricted, Not
            ' Restricted, Not Defined.
            NewNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "LogOn Hours", "A", 0)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "01.01", "Restricted", "E", intERestrictedCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "02.01", "Restricted", "D", intDRestrictedCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "03.01", "Not Restricted", "E", intENotRestrictedCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "04.01", "Not Restricted", "D", intDNotRestrictedCount)
            ' The Not Defined rows count users whose LOGONHOURS was "0" or empty.
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "05.02", "Not Defined", "E", intENotDefinedCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "06.02", "Not Defined", "D", intDNotDefinedCount)
        Catch ex As Exception
            'Record the error message 
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    '------------------------------------------------------------------------------------
    '   This Block of code is dedicated to inserting the result as nodes in the TreeView
    '   - InsertPwdExpirationDateStatInTV
    '------------------------------------------------------------------------------------
    Public Sub InsertPwdExpirationDateStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        ' A failure anywhere in this method is logged, and no nodes are added for it.
        Try
            ' Counters for dates already in the past, split by how long ago the password expired.
            Dim intExpiredE8To30daysCount As Integer = 0
            Dim intExpiredD8To30daysCount As Integer = 0
            Dim intExpiredE2To7daysCount As Integer = 0
            Dim intExpiredD2To7daysCount As Integer = 0
            Dim intExpiredE1dayCount As Integer = 0
            Dim intExpiredD1dayCount As Integer = 0
            Dim intExpiredEMore30daysCount As Integer = 0
            Dim intExpiredDMore30daysCount As Integer = 0

            ' Policy counters keyed on the exact 0/1 values of the disable flag and the
            ' don't-expire flag. A user whose flags hold any other value adds to none of them.
            Dim intENotSetToExpire As Integer = 0
            Dim intDNotSetToExpire As Integer = 0
            Dim intENotSetToNotExpire As Integer = 0
            Dim intDNotSetToNotExpire As Integer = 0
            Dim intENotSetToExpDateSet As Integer = 0
            Dim intDNotSetToExpDateSet As Integer = 0
            Dim intENotSetToExpDateNotSet As Integer = 0
            Dim intDNotSetToExpDateNotSet As Integer = 0

            ' Counters for expiry dates still in the future, split by how soon the password
            ' expires.
            Dim intDOneDayCount As Integer = 0
            Dim intEOneDayCount As Integer = 0
            Dim intDOneTo7DaysCount As Integer = 0
            Dim intEOneTo7DaysCount As Integer = 0
            Dim intD7To30DaysCount As Integer = 0
            Dim intE7To30DaysCount As Integer = 0
            Dim intDMore30daysCount As Integer = 0
            Dim intEMore30daysCount As Integer = 0
            ' This value is reassigned only for users with a usable expiry date, and it is read
            ' only inside that same block.
            Dim intEDaysCount As TimeSpan
            'List all users attributes
            Dim NewNode1 As TreeNode
            ' These hold the two "Set To Expire" nodes so that the date-set and date-not-set rows
            ' can be nested under them.
            Dim NewNodeE As TreeNode
            Dim NewNodeD As TreeNode
            ' The checks below are independent Ifs, so one user can add to a policy counter and
            ' also to one date bucket.
            For Each ClAttribute As PublicVariables.ClassUserAttributes In lstClUserAttributes
                'Setting Up Account Status (Active or Disabled)
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 0 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                    ' Enabled account whose password is set to expire.
                    intENotSetToExpire += 1
                End If
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                    ' Disabled account whose password is set to expire.
                    intDNotSetToExpire += 1
                End If

                ' Users whose password is set to expire are split again by whether
                ' PASSWORDEXPIRATIONDATE holds a date.
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 0 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                    ' A value counts as a date set only when it is not "0" and IsDate accepts it.
                    If ClAttribute.PASSWORDEXPIRATIONDATE <> "0" And IsDate(ClAttribute.PASSWORDEXPIRATIONDATE) Then
                        intENotSetToExpDateSet += 1
                    ElseIf ClAttribute.PASSWORDEXPIRATIONDATE = "0" Or IsDate(ClAttribute.PASSWORDEXPIRATIONDATE) = 0 Then
                        intENotSetToExpDateNotSet += 1
                    End If
                End If
                ' Same split as above, for disabled accounts.
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                    If ClAttribute.PASSWORDEXPIRATIONDATE <> "0" And IsDate(ClAttribute.PASSWORDEXPIRATIONDATE) Then
                        intDNotSetToExpDateSet += 1
                    ElseIf ClAttribute.PASSWORDEXPIRATIONDATE = "0" Or IsDate(ClAttribute.PASSWORDEXPIRATIONDATE) = 0 Then
                        intDNotSetToExpDateNotSet += 1
                    End If
                End If

                ' Users with the don't-expire flag never reach the date-set/not-set split. They
                ' are only counted as "Set To Not Expire".
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 0 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 1 Then
                    intENotSetToNotExpire += 1
                End If
                ' Disabled account whose password is set not to expire.
                If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 And ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 1 Then
                    intDNotSetToNotExpire += 1
                End If

                ' Date bucketing ignores both flags, so a don't-expire account with a valid expiry
                ' date is still counted in a future or expired bucket.
                If ClAttribute.PASSWORDEXPIRATIONDATE <> "0" And IsDate(ClAttribute.PASSWORDEXPIRATIONDATE) Then
                    ' Now minus the expiry date is negative while the expiry is still ahead. An
                    ' expiry 10 days from now gives -10, which is not below -30 but is below -7,
                    ' so it lands in the 7-to-30-day bucket.
                    intEDaysCount = DateTime.Now - Convert.ToDateTime(ClAttribute.PASSWORDEXPIRATIONDATE)
                    ' Future-side thresholds use a strict <, so exactly -30 days falls into the
                    ' 7-to-30 bucket, not the more-than-30 one.
                    If intEDaysCount.TotalDays < -30 Then
                        'Password expires in more than 30 days
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDMore30daysCount += 1
                        Else
                            intEMore30daysCount += 1
                        End If
                    ElseIf intEDaysCount.TotalDays < -7 Then
                        'Password expires in 7 to 30 days
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, expires in more than 7 and up to 30 days.
                            intD7To30DaysCount += 1
                        Else
                            intE7To30DaysCount += 1
                        End If
                    ElseIf intEDaysCount.TotalDays < -1 Then
                        'Password expires in 1 to 7 days
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, expires in more than 1 and up to 7 days.
                            intDOneTo7DaysCount += 1
                        Else
                            intEOneTo7DaysCount += 1
                        End If
                    ElseIf intEDaysCount.TotalDays <= 0 Then
                        'Password expires within 1 day
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' This branch is reached for values from -1 up to and including 0.
                            ' Expiry 6 hours ahead gives -0.25, and an expiry of exactly now still
                            ' counts as not yet expired.
                            intDOneDayCount += 1
                        Else
                            intEOneDayCount += 1
                        End If

                    ElseIf intEDaysCount.TotalDays <= 1 Then
                        ' Positive values mean the expiry has passed. 0.5 means it expired half a
                        ' day ago and lands here, while 3 falls through to the 2-to-7-day bucket.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intExpiredD1dayCount += 1
                        Else
                            intExpiredE1dayCount += 1
                        End If

                    ElseIf intEDaysCount.TotalDays <= 7 Then
                        ' Expired more than 1 and up to 7 days ago.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intExpiredD2To7daysCount += 1
                        Else
                            intExpiredE2To7daysCount += 1
                        End If

                    ElseIf intEDaysCount.TotalDays <= 30 Then
                        ' Expired more than 7 and up to 30 days ago.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intExpiredD8To30daysCount += 1
                        Else
                            intExpiredE8To30daysCount += 1
                        End If

                    ElseIf intEDaysCount.TotalDays > 30 Then
                        ' Every positive value above 30 lands here.
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intExpiredDMore30daysCount += 1
                        Else
                            intExpiredEMore30daysCount += 1
                        End If

                    End If

                End If

            Next
            NewNodeE = New TreeNode
            NewNodeD = New TreeNode
            NewNode1 = New TreeNode
            ' The first header holds the policy counters and the future-expiry buckets.
            NewNode1 = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Password Expires in", "A", 0)
            ' The E and D "Set To Expire" nodes are captured from the return value so that rows 05
            ' to 08 become their children rather than siblings.
            NewNodeE = InsertNodeInTreeViewTestResults(NewNode1, strTestID & "01.01", "Set To Expire", "E", intENotSetToExpire)
            NewNodeD = InsertNodeInTreeViewTestResults(NewNode1, strTestID & "02.01", "Set To Expire", "D", intDNotSetToExpire)
            ' The "Set To Not Expire" rows stay directly under the header.
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "03.05", "Set To Not Expire", "E", intENotSetToNotExpire)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "04.05", "Set To Not Expire", "D", intDNotSetToNotExpire)
            ' Expiration Date Set or Not Set rows are attached to the matching E or D node, which
            ' makes them subsets of that node's count.
            InsertNodeInTreeViewTestResults(NewNodeE, strTestID & "05.01", "Expiration Date Set", "E", intENotSetToExpDateSet)
            InsertNodeInTreeViewTestResults(NewNodeD, strTestID & "06.01", "Expiration Date Set", "D", intDNotSetToExpDateSet)
            InsertNodeInTreeViewTestResults(NewNodeE, strTestID & "07.05", "Expiration Date Not Set", "E", intENotSetToExpDateNotSet)
            InsertNodeInTreeViewTestResults(NewNodeD, strTestID & "08.05", "Expiration Date Not Set", "D", intDNotSetToExpDateNotSet)

            ' Future-expiry buckets, listed from soonest to latest.
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "09.03", "<= 1 day", "E", intEOneDayCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "10.01", "<= 1 day", "D", intDOneDayCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "11.02", "> 1 day And <= 7 days", "E", intEOneTo7DaysCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "12.01", "> 1 day And <= 7 days", "D", intDOneTo7DaysCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "13.02", "> 7 days And <= 30 days", "E", intE7To30DaysCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "14.01", "> 7 days And <= 30 days", "D", intD7To30DaysCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "15.01", "> 30 days", "E", intEMore30daysCount)
            InsertNodeInTreeViewTestResults(NewNode1, strTestID & "16.01", "> 30 days", "D", intDMore30daysCount)

            ' A second header, "Password Expired", is added under the same parent with the same
            ' "00.00" suffix as the first header. The expired buckets hang beneath it.
            Dim twNodeExpiredPwd As TreeNode = New TreeNode
            ' Expired Pwd
            twNodeExpiredPwd = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Password Expired", "A", 0)
            'Expired Pwd <= 1 day
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "17.01", "<= 1 day", "E", intExpiredE1dayCount)
            'Expired Pwd <= 1 day
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "18.01", "<= 1 day", "D", intExpiredD1dayCount)
            'Expired Pwd > 1 day <= 7 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "19.02", "> 1 day and <= 7 days", "E", intExpiredE2To7daysCount)
            'Expired Pwd > 1 day <= 7 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "20.01", "> 1 day and <= 7 days", "D", intExpiredD2To7daysCount)
            'Expired Pwd > 7 days <= 30 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "21.03", "> 7 days and <= 30 days", "E", intExpiredE8To30daysCount)
            'Expired Pwd > 7 days <= 30 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "22.01", "> 7 days and <= 30 days", "D", intExpiredD8To30daysCount)
            'Expired Pwd > 30 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "23.04", "> 30 days", "E", intExpiredEMore30daysCount)
            'Expired Pwd > 30 days
            InsertNodeInTreeViewTestResults(twNodeExpiredPwd, strTestID & "24.01", "> 30 days", "D", intExpiredDMore30daysCount)
        Catch ex As Exception
            'Record the error message 
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub
    '---------------------------------------------------------------------------------------------------
    '   This Block of code is dedicated to inserting the result as nodes in the TreeView
    '   - InsertPwdLastSetStatInTV
    '---------------------------------------------------------------------------------------------------
    Public Sub InsertPwdLastSetStatInTV(ByVal TvParentNode As TreeNode, ByVal strTestID As String)
        ' A failure anywhere in this method is logged, and no nodes are added for it.
        Try
            ' E/D pairs for each password-age bucket, from 1 day up to more than 1 year.
            Dim intPL1DayCount As Integer = 0
            Dim intDPL1DayCount As Integer = 0
            Dim intPL7DaysCount As Integer = 0
            Dim intDPL7DaysCount As Integer = 0
            Dim intPL30DaysCount As Integer = 0
            Dim intDPL30DaysCount As Integer = 0
            Dim intPL90DaysCount As Integer = 0
            Dim intDPL90DaysCount As Integer = 0
            Dim intPL180DaysCount As Integer = 0
            Dim intDPL180DaysCount As Integer = 0
            Dim intPLMore180DaysCount As Integer = 0
            Dim intDPLMore180DaysCount As Integer = 0
            Dim intPLMore1yearCount As Integer = 0
            Dim intDPLMore1yearCount As Integer = 0
            ' Two more E/D pairs: must change password at next logon, and attribute not set.
            Dim intMustChangePwdNextLogonE As Integer = 0
            Dim intMustChangePwdNextLogonD As Integer = 0
            Dim intPwdLastSetNotSetEnabled As Integer = 0
            Dim intPwdLastSetNotSetDisabled As Integer = 0
            ' This value is assigned only for users whose PWDLASTSET parses as a date.
            Dim intDaysCount As TimeSpan
            'List all users attributes
            Dim NewNode As TreeNode
            ' Each user adds to exactly one counter.
            For Each ClAttribute As PublicVariables.ClassUserAttributes In lstClUserAttributes
                'Checking if Password Last Set is set to 0 as that mean Password last set has to changed at next logon or Dont Expire Password is set
                If ClAttribute.PWDLASTSET = "0" Then 'Set to must change password at next logon or don't expire password 
                    ' With the don't-expire flag at 0, "0" is read as must change at next logon.
                    ' Any other flag value sends the user to the Attribute Not Set counters.
                    If ClAttribute.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then ' Don't ExpirePassword not set
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then 'Checking if account is disabled
                            intMustChangePwdNextLogonD += 1
                        Else
                            intMustChangePwdNextLogonE += 1
                        End If
                    Else
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then 'Checking if account is disabled
                            intPwdLastSetNotSetDisabled += 1
                        Else
                            intPwdLastSetNotSetEnabled += 1
                        End If
                    End If
                ElseIf IsDate(ClAttribute.PWDLASTSET) Then
                    ' Now minus the set date, positive for the past. A password set 200 days ago
                    ' gives 200, which lands in the "> 180 days and <= 1 year" bucket.
                    intDaysCount = DateTime.Now - Convert.ToDateTime(ClAttribute.PWDLASTSET)
                    ' Bounds are inclusive and tested in ascending order. A set date in the future
                    ' gives a negative value and is counted in "<= 1 day".
                    If intDaysCount.TotalDays <= 1 Then
                        'Password last set <= 1 day ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            intDPL1DayCount += 1

                        Else
                            intPL1DayCount += 1
                        End If

                    ElseIf intDaysCount.TotalDays <= 7 Then
                        'Password last set 1 - 7 days ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, set more than 1 and up to 7 days ago.
                            intDPL7DaysCount += 1

                        Else
                            intPL7DaysCount += 1
                        End If
                    ElseIf intDaysCount.TotalDays <= 30 Then
                        'Password last set 7 - 30 days ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, set more than 7 and up to 30 days ago.
                            intDPL30DaysCount += 1
                        Else
                            intPL30DaysCount += 1
                        End If

                    ElseIf intDaysCount.TotalDays <= 90 Then
                        'Password last set 30 - 90 days ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, set more than 30 and up to 90 days ago.
                            intDPL90DaysCount += 1
                        Else
                            intPL90DaysCount += 1
                        End If

                    ElseIf intDaysCount.TotalDays <= 180 Then
                        'Password last set 90 - 180 days ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, set more than 90 and up to 180 days ago.
                            intDPL180DaysCount += 1
                        Else
                            intPL180DaysCount += 1
                        End If
                    ElseIf intDaysCount.TotalDays <= 365 Then
                        'Password last set 180 days - 1 year ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Disabled, set more than 180 and up to 365 days ago.
                            intDPLMore180DaysCount += 1
                        Else
                            intPLMore180DaysCount += 1
                        End If

                    ElseIf intDaysCount.TotalDays > 365 Then
                        'Password last set more than 1 year ago
                        If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then
                            ' Every value above 365 lands here.
                            intDPLMore1yearCount += 1
                        Else
                            intPLMore1yearCount += 1
                        End If
                    End If
                Else
                    ' A value that is neither "0" nor a date uses the same counters as the
                    ' don't-expire "0" case. The Attribute Not Set rows therefore combine both
                    ' cases.
                    If ClAttribute.UAC_02_ACCOUNTDISABLE = 1 Then 'Checking if account is disabled
                        intPwdLastSetNotSetDisabled += 1
                    Else
                        intPwdLastSetNotSetEnabled += 1
                    End If
                End If

            Next

            NewNode = New TreeNode
            ' Header and eighteen children, listed in ascending age and then the two special
            ' categories.
            NewNode = InsertNodeInTreeViewTestResults(TvParentNode, strTestID & "00.00", "Password Last Set", "A", 0)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "01.01", "<= 1 day", "E", intPL1DayCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "02.01", "<= 1 day", "D", intDPL1DayCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "03.01", "> 1 day and <= 7 days", "E", intPL7DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "04.01", "> 1 day and <= 7 days", "D", intDPL7DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "05.01", "> 7 days and <= 30 days", "E", intPL30DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "06.01", "> 7 days and <= 30 days", "D", intDPL30DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "07.01", "> 30 days and <= 90 days", "E", intPL90DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "08.01", "> 30 days and <= 90 days", "D", intDPL90DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "09.03", "> 90 days and <= 180 days", "E", intPL180DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "10.01", "> 90 days and <= 180 days", "D", intDPL180DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "11.04", "> 180 days and <= 1 year", "E", intPLMore180DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "12.01", "> 180 days and <= 1 year", "D", intDPLMore180DaysCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "13.05", "> 1 year", "E", intPLMore1yearCount)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "14.01", "> 1 year", "D", intDPLMore1yearCount)
            ' Users with PWDLASTSET "0" and the don't-expire flag at 0.
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "15.01", "Must Change Password at Next Logon", "E", intMustChangePwdNextLogonE)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "16.01", "Must Change Password at Next Logon", "D", intMustChangePwdNextLogonD)
            ' Users with an unparseable value, or with "0" combined with a don't-expire flag other
            ' than 0.
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "17.03", "Attribute Not Set", "E", intPwdLastSetNotSetEnabled)
            InsertNodeInTreeViewTestResults(NewNode, strTestID & "18.03", "Attribute Not Set", "D", intPwdLastSetNotSetDisabled)

        Catch ex As Exception
            'Record the error message 
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try

    End Sub

End Class
