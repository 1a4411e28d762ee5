Partial Public Class FrmUsersTestResults
    Inherits Form

    Public Sub ShowResultsInfoInLV(ByVal strTestID As String)
        ' All branches share this one Try. An exception while checking any entry ends the walk at
        ' that entry, skips AdjustListViewColumnWidth, and goes to the Catch for logging. Nothing
        ' here removes the rows that were already added before the failure.
        Try

            '**** Declaring Variables  *******
            Dim intUsersCounter As Integer

            '*****************************
            '*****  HIGH RISK Findings ****
            '*****************************
            Select Case strTestID
                ' No filter at all: every entry in lstClUserAttributes becomes a row, so the final
                ' row number equals the list's Count. This is the only case that ignores
                ' UAC_02_ACCOUNTDISABLE. Its total matches the sum of the two cases that follow
                ' only while that flag never holds anything but 0 or 1.
                Case "01.00.00.01.00" '*** Number of AD User Accounts (Enabled and Disabled) ...
                    ' With no arguments, PrepareResultsLV sets up the default layout that most
                    ' cases use. In every case the titles given to PrepareResultsLV are repeated,
                    ' in the same order, in the PutInfoInLV call, so change both together when
                    ' editing a case.
                    PrepareResultsLV()
                    For Each objCLUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The counter is raised before the call, so with three entries the rows
                        ' are numbered 1, 2 and 3, and an empty list adds no rows at all.
                        intUsersCounter += 1
                        PutInfoInLV(objCLUserAttributes, intUsersCounter)
                    Next
                ' UAC_02_ACCOUNTDISABLE = 0 is the enabled test used by every later case. An entry
                ' holding any value other than 0 or 1 would show up in neither this list nor the
                ' disabled one below.
                Case "01.01.01.01.01" '*** Number of AD Enabled User Accounts ...
                    PrepareResultsLV()
                    For Each objCLUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The whole filter is this single flag comparison; no other attribute of
                        ' the entry is read before the row is added.
                        If objCLUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objCLUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Mirror of the enabled case with the flag at 1. Together the two cases split the
                ' list completely only when the flag holds 0 or 1.
                Case "01.01.01.02.01" '*** Number of AD Disabled User Accounts ...
                    PrepareResultsLV()
                    For Each objCLUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objCLUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objCLUserAttributes, intUsersCounter)
                        End If
                    Next
                ' All five IDs share one body, and nothing in it reads which of the five was
                ' passed, so each of them produces the same rows. ACCOUNTLOCKED is used here as a
                ' truth value but is compared with 0 in the without-lockout cases further down.
                ' For a numeric or Boolean property those two tests are exact complements, so
                ' every enabled entry falls into exactly one of the two groups.
                Case "01.02.01.01.01", "01.02.01.01.02", "01.02.01.01.03", "01.02.01.01.04", "01.02.01.01.05" '*** These tests have the same code with different number of days for login for both (Enabled and Disabled) User Accounts ...
                    ' Two extra columns are added in this order. The PutInfoInLV call below
                    ' repeats the same two titles in the same order, so that the values line up
                    ' under the headers set here.
                    PrepareResultsLV("Last Attempt", "Number of Attempts")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' AndAlso short-circuits, so the disabled flag is read only for entries
                        ' that test as locked.
                        If objClUserAttributes.ACCOUNTLOCKED AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                        End If
                    Next
                ' Same lockout test as the five IDs above, narrowed to disabled entries; these
                ' five IDs also share one body that does not depend on which ID was passed.
                Case "01.02.01.02.01", "01.02.01.02.02", "01.02.01.02.03", "01.02.01.02.04", "01.02.01.02.05" '*** Number of Disabled AD User Accounts with Account Lockout ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The same condition written on one line; only the flag value 1 differs
                        ' from the enabled branch.
                        If objClUserAttributes.ACCOUNTLOCKED AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                        End If
                    Next
                ' ACCOUNTLOCKED = 0 is the complement of the truth test used in the lockout cases:
                ' a Boolean False compares equal to 0 in VB, and so does a numeric zero. Enabled
                ' entries not listed here therefore appear in the lockout lists above.
                Case "01.02.01.03.01" '*** Number of Enabled AD User Accounts without Account Lockout ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Both comparisons must hold; AndAlso skips the flag read when the entry
                        ' is locked.
                        If objClUserAttributes.ACCOUNTLOCKED = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the unlocked list; together with the disabled lockout
                ' IDs it covers every disabled entry.
                Case "01.02.01.04.01" '*** Number of Disabled AD User Accounts without Account Lockout ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTLOCKED = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Adds UAC_10_NORMAL_ACCOUNT = 1 to the enabled test. Unlike the plain enabled
                ' count near the top, this list leaves out enabled entries whose normal-account
                ' flag is clear.
                Case "01.03.02.01.01" '*** Number of Enabled AD User Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_10_NORMAL_ACCOUNT = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the normal-account flag at 1. An entry with
                ' UAC_10_NORMAL_ACCOUNT at some value other than 0 or 1 would land in none of the
                ' four 01.03.02 lists.
                Case "01.03.02.02.01" '*** Number of Disabled AD User Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_10_NORMAL_ACCOUNT = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' NORMAL_ACCOUNT = 0 gives the complement of the two cases above. The four
                ' 01.03.02 cases split the list by the two flags, one list for each pair of
                ' values.
                Case "01.03.02.03.02" '*** Number of Enabled AD User NOT "NORMAL" Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_10_NORMAL_ACCOUNT = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose normal-account flag is clear; the last of the four-way
                ' split by the two flags.
                Case "01.03.02.04.02" '*** Number of Disabled AD User NOT "NORMAL" Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_10_NORMAL_ACCOUNT = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Any non-empty SIDHISTORY text counts; the contents are never inspected. Length
                ' is read on the property directly, so if it held Nothing a NullReferenceException
                ' would end the method in the Catch, and later entries would not be listed.
                Case "01.05.02.01.02" '*** Number of Enabled AD User Accounts with SIDHistory ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The Length test comes first, so with AndAlso the disabled flag is read
                        ' only for entries that have history text.
                        If objClUserAttributes.SIDHISTORY.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled version of the SIDHISTORY test; an entry appears here or in the enabled
                ' list, never both, because the flag value differs.
                Case "01.05.02.02.02"  '*** Number of Disabled AD User Accounts with SIDHistory ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SIDHISTORY.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Only the presence of MAIL text is tested. A single character is enough to pass,
                ' and the address format is not checked.
                Case "01.06.01.01.01"  '*** Number of Enabled AD User Accounts with Mailbox ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MAIL.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with any MAIL text, using the same Length rule as the enabled
                ' case above.
                Case "01.06.01.02.01"  '*** Number of Disabled AD User Accounts with Mailbox ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MAIL.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' THUMBNAILPHOTO is used as a truth value, so the photo data itself is never read
                ' here. Whatever the property holds must convert to True for the entry to be
                ' listed.
                Case "01.07.01.01.01"  '*** Number of Enabled AD User Accounts with Thumbnail Photo ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.THUMBNAILPHOTO AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the photo test, with the same truth-value rule.
                Case "01.07.01.02.01"  '*** Number of Disabled AD User Accounts with Thumbnail Photo ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.THUMBNAILPHOTO AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' USERCERTIFICATE is also tested only for truth. The certificate is not parsed,
                ' and no validity period is checked.
                Case "01.08.01.01.01"  '*** Number of Enabled AD User Accounts with User Certificate ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERCERTIFICATE AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries that pass the same certificate truth test.
                Case "01.08.01.02.01"  '*** Number of Disabled AD User Accounts with User Certificate ... 
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERCERTIFICATE AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Adds a 'WWW Home Page' column so that the page text can be shown next to each
                ' matching entry. The filter itself only requires that WWWHOMEPAGE is non-empty.
                Case "01.09.01.01.01"  '*** Number of Enabled AD User Accounts with WWW Home Page ... 
                    PrepareResultsLV("WWW Home Page")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The text can be anything non-empty; the code does no URL check.
                        If objClUserAttributes.WWWHOMEPAGE.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "WWW Home Page")
                        End If
                    Next
                ' Disabled version; it uses the same extra column and passes the same title to
                ' both calls.
                Case "01.09.01.02.01"  '*** Number of Disabled AD User Accounts with WWW Home Page ... 
                    PrepareResultsLV("WWW Home Page")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.WWWHOMEPAGE.Length > 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "WWW Home Page")
                        End If
                    Next
                ' SAMACCOUNTTYPE is held as text and compared after Trim. ' 0 ' therefore matches,
                ' but the same number written with leading zeros or in another base would not. The
                ' 01.17 cases each require an exact decimal string, so an entry lands in at most
                ' one of them per flag value.
                Case "01.17.01.01.01"  '*** Number of Enabled AD Users ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Trim runs before the comparison, so surrounding spaces in the stored
                        ' text do not block a match.
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "0" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose trimmed SAMACCOUNTTYPE is exactly "0".
                Case "01.17.01.02.01"  '*** Number of Disabled AD Users ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "0" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact match on a second decimal string. The next pair's value differs only in
                ' its last digit, so the whole string must match; a prefix or numeric-range test
                ' would merge the two groups.
                Case "01.17.01.03.01" '*** Number of Enabled AD Non-Account Users ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' String equality, not numeric comparison, so '268435456.0' or a value
                        ' padded with zeros inside would not be counted.
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "268435456" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the 268435456 case.
                Case "01.17.01.04.01" '*** Number of Disabled AD Non-Account Users ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "268435456" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact match on 268435457. An entry whose value is one lower falls into the
                ' previous pair instead.
                Case "01.17.01.05.01" '*** Number of Enabled AD Machine Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The same Trim-then-compare rule as the other 01.17 cases.
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "268435457" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the 268435457 value.
                Case "01.17.01.06.01" '*** Number of Disabled AD Machine Accounts ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "268435457" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text match on 536870912, combined with the enabled flag.
                Case "01.17.01.07.01" '*** Number of Enabled AD Trust Accounts to Inter-Domain Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Exact text match after Trim; there is no numeric parsing of
                        ' SAMACCOUNTTYPE anywhere in these cases.
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "536870912" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the 536870912 case.
                Case "01.17.01.08.01" '*** Number of Disabled AD Trust Accounts to Inter-Domain Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "536870912" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Matches 536870913, one above the previous pair's value; again only an exact
                ' string match counts.
                Case "01.17.01.09.01" '*** Number of Enabled AD Trust Accounts to Windows NT 3.51 Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "536870913" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the 536870913 value.
                Case "01.17.01.10.01" '*** Number of Disabled AD Trust Accounts to Windows NT 3.51 Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "536870913" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text match on 805306368 with the enabled flag.
                Case "01.17.01.11.01" '*** Number of Enabled AD Trust Accounts to Inter-Forest Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306368" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the 805306368 case.
                Case "01.17.01.12.01" '*** Number of Disabled AD Trust Accounts to Inter-Forest Account ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306368" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Matches 805306369 exactly; the neighbouring 805306368 and 805306370 values each
                ' have their own pair of cases.
                Case "01.17.01.13.01" '*** Number of Enabled AD Accounts with GROUP_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306369" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the 805306369 value.
                Case "01.17.01.14.01" '*** Number of Disabled AD Accounts with GROUP_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306369" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text match on 805306370 with the enabled flag.
                Case "01.17.01.15.04" '*** Number of Enabled AD Accounts with NON_SECURITY_GROUP_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306370" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the 805306370 case.
                Case "01.17.01.16.04" '*** Number of Disabled AD Accounts with NON_SECURITY_GROUP_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "805306370" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text match on 1073741824 with the enabled flag.
                Case "01.17.01.17.01" '*** Number of Enabled AD Accounts with APP_BASIC_GROUP ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "1073741824" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the 1073741824 value.
                Case "01.17.01.18.01" '*** Number of Disabled AD Accounts with APP_BASIC_GROUP ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "1073741824" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Matches 1073741825, one above the previous pair; exact string equality keeps the
                ' two groups apart.
                Case "01.17.01.19.01" '*** Number of Enabled AD Accounts with APP_QUERY_GROUP ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "1073741825" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the 1073741825 case.
                Case "01.17.01.20.01" '*** Number of Disabled AD Accounts with APP_QUERY_GROUP ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "1073741825" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text match on 2147483647 with the enabled flag.
                Case "01.17.01.21.01" '*** Number of Enabled AD Accounts with SAM_DOMAIN_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "2147483647" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the 2147483647 value.
                Case "01.17.01.22.01" '*** Number of Disabled AD Accounts with SAM_DOMAIN_OBJECT ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "2147483647" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                Case "01.17.01.23.03" '*** Number of Enabled AD Accounts with Unidentified SAMACCOUNTTYPE value ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Trim is what lets whitespace-only text count as empty here.
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose trimmed SAMACCOUNTTYPE is empty, with the same whitespace
                ' rule as the enabled case.
                Case "01.17.01.24.03" '*** Number of Disabled AD Accounts with Unidentified SAMACCOUNTTYPE value ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Trim = "" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Only ACCOUNTEXPIRES text other than '0' that IsDate accepts is converted, so
                ' Convert.ToDateTime is reached only for text that parses. TSVal is expiry minus
                ' Now, so TotalDays <= 0 selects expiry moments already reached. There is no lower
                ' limit: an expiry 400 days in the past gives -400 and is listed here along with
                ' one that passed an hour ago.
                Case "01.18.03.01.04" '*** Number of Enabled AD User Accounts with Account Expiry Date within 1 Day Before ...
                    ' The 'Account Expires' column is added so the stored expiry text is shown
                    ' beside each row; every account-expiry case uses it.
                    PrepareResultsLV("Account Expires")

                    ' Each Case block in VB has its own scope, which is why the same TSVal name
                    ' can be declared again in every date case.
                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The '0' check comes first, and AndAlso then skips IsDate and the
                        ' conversion for those entries. '0' is left to the 'never expires' cases
                        ' below, whatever IsDate would make of it.
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            ' TotalDays is fractional and also counts the time of day. An expiry
                            ' six hours from now gives 0.25, fails this test, and goes to the next
                            ' bucket (above 0 up to 1).
                            If TSVal.TotalDays <= 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Disabled version of the 'expiry already reached' bucket, with the same open
                ' lower end.
                Case "01.18.03.02.01" '*** Number of Disabled AD User Accounts with Account Expiry Date within 1 Day Before ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            ' The same TotalDays <= 0 boundary as the enabled case; exactly 0
                            ' belongs to this bucket, not to the next.
                            If TSVal.TotalDays <= 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' The bucket is above 0 and up to 1 day ahead. An expiry 18 hours away gives 0.75
                ' and lands here; exactly 1.0 still counts, and 1.01 moves to the 1–7 bucket.
                Case "01.18.03.03.04" '*** Number of Enabled AD User Accounts with Account Expiry Date within 1 - 2 Days ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            ' The plain And evaluates both TotalDays comparisons, but they are
                            ' cheap and have no side effects; AndAlso then adds the flag test.
                            If TSVal.TotalDays > 0 And TSVal.TotalDays <= 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 0–1 day bucket.
                Case "01.18.03.04.01" '*** Number of Disabled AD User Accounts with Account Expiry Date within 1 - 2 Days ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 0 And TSVal.TotalDays <= 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days ahead. An expiry 36 hours away gives 1.5
                ' and is listed here. The lower bound is exclusive, so it meets the previous
                ' bucket without overlap.
                Case "01.18.03.05.03" '*** Number of Enabled AD User Accounts with Account Expiry Date within 2 - 7 Days ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Disabled entries whose expiry is between 1 and 7 days ahead.
                Case "01.18.03.06.01" '*** Number of Disabled AD User Accounts with Account Expiry Date within 2 - 7 Days ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days ahead. An expiry ten days out gives 10.0
                ' and is listed; day 30 itself is the last one included.
                Case "01.18.03.07.02" '*** Number of Enabled AD User Accounts with Account Expiry Date within 1 Week - 1 Month ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 7–30 day bucket.
                Case "01.18.03.08.01" '*** Number of Disabled AD User Accounts with Account Expiry Date within 1 Week - 1 Month ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' No upper limit: any expiry more than 30 days ahead is listed, whether it is 31
                ' days or decades away. The five dated buckets (<=0, 0–1, 1–7, 7–30, >30) cover
                ' every parsed expiry exactly once.
                Case "01.18.03.09.02" '*** Number of Enabled AD User Accounts with Account Expiry Date after 1 Month ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Disabled entries with expiry more than 30 days ahead.
                Case "01.18.03.10.01" '*** Number of Disabled AD User Accounts with Account Expiry Date after 1 Month ...
                    PrepareResultsLV("Account Expires")

                    Dim TSVal As TimeSpan
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES <> "0" AndAlso
                            IsDate(objClUserAttributes.ACCOUNTEXPIRES) Then
                            'Get number of days between Now and Account Expires Date
                            TSVal = Convert.ToDateTime(objClUserAttributes.ACCOUNTEXPIRES) - Now

                            If TSVal.TotalDays > 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                            End If
                        End If
                    Next
                ' Requires ACCOUNTEXPIRES to be exactly '0'. Text such as ' 0' or an empty string
                ' does not match, and text that is neither '0' nor a date appears in none of the
                ' account-expiry lists.
                Case "01.18.03.11.01" '*** Number of Enabled AD User Accounts with Never Account Expiry Date ...
                    PrepareResultsLV("Account Expires")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' There is no date parsing here at all, only the literal comparison with
                        ' '0' and the flag.
                        If objClUserAttributes.ACCOUNTEXPIRES = "0" AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                        End If
                    Next
                ' Disabled entries whose ACCOUNTEXPIRES is exactly '0'.
                Case "01.18.03.12.01" '*** Number of Disabled AD User Accounts with Never Account Expiry Date ...
                    PrepareResultsLV("Account Expires")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ACCOUNTEXPIRES = "0" AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Account Expires")
                        End If
                    Next
                ' GetLastLogOn gets both logon attributes and returns text. Only text that IsDate
                ' accepts is timed, so entries without a usable logon are skipped here and picked
                ' up by the NEVER LOGON cases. TSVal is Now minus the logon, so age grows over
                ' time. TotalDays <= 1 has no lower bound, so a logon stamped later than Now gives
                ' a negative span and is listed in this bucket too.
                Case "01.19.02.01.01" '*** Number of Enabled AD User Accounts with Last Login within 1 Day ...
                    PrepareResultsLV()

                    Dim TSVal As TimeSpan
                    Dim dtLogOnDate As DateTime
                    ' The starting '0' is overwritten on every pass before it is used, so it never
                    ' affects which rows are added.
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            ' The operand order gives a positive age for past logons; reversing it
                            ' would flip the sign and move every entry into this first bucket.
                            TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays <= 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled version of the logon-within-a-day bucket, with the same open lower end
                ' for future-stamped logons.
                Case "01.19.02.02.01" '*** Number of Disabled AD User Accounts with Last Login within 1 Day ...
                    PrepareResultsLV()

                    Dim TSVal As TimeSpan
                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            ' The same age calculation as the enabled case; the flag test comes
                            ' after it, so the conversion runs for every dated entry whatever its
                            ' flag.
                            TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays <= 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days since the last logon. A logon 3.5 days
                ' ago gives 3.5 and is listed; one exactly 1 day old stays in the previous bucket.
                Case "01.19.02.03.01" '*** Number of Enabled AD User Accounts with Last Login within 1 - 7 Days ...
                    PrepareResultsLV()

                    Dim TSVal As TimeSpan
                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            ' The span includes hours, so a logon 26 hours ago counts as 1.08 days
                            ' and lands in this bucket.
                            TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 1–7 day logon bucket.
                Case "01.19.02.04.01" '*** Number of Disabled AD User Accounts with Last Login within 1 - 7 Days ...
                    PrepareResultsLV()

                    Dim TSVal As TimeSpan
                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 15 days: a logon 10 days ago lands here, and one
                ' 15.5 days ago moves on. Here dtLogOnDate and TSVal are declared inside the loop
                ' instead of before it, which changes nothing about the result.
                Case "01.19.02.05.01" '*** Number of Enabled AD User Accounts with Last Login within 1 Week - 2 Weeks ...
                    PrepareResultsLV()

                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            Dim dtLogOnDate As DateTime = Convert.ToDateTime(strDateString)
                            ' A fresh span is computed for each dated entry; nothing carries over
                            ' from one entry to the next.
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 15 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled entries whose last logon is more than 7 and up to 15 days ago.
                Case "01.19.02.06.01" '*** Number of Disabled AD User Accounts with Last Login within 1 Week - 2 Weeks ...
                    PrepareResultsLV()


                    ' As in the other logon cases, the initial '0' is replaced by the GetLastLogOn
                    ' result before any test reads it.
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            Dim dtLogOnDate As DateTime = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 15 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' The bucket is above 15 and up to 30 days since the last logon. Its lower edge
                ' matches the previous bucket's upper edge, so a logon exactly 15 days ago counts
                ' only in the 7–15 list.
                Case "01.19.02.07.02" '*** Number of Enabled AD User Accounts with Last Login within 2 Weeks - 1 Month ...
                    PrepareResultsLV()


                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            Dim dtLogOnDate As DateTime = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 15 And TSVal.TotalDays <= 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 15–30 day logon bucket.
                Case "01.19.02.08.01" '*** Number of Disabled AD User Accounts with Last Login within 2 Weeks - 1 Month ...
                    PrepareResultsLV()


                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            Dim dtLogOnDate As DateTime = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 15 And TSVal.TotalDays <= 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' The bucket is above 30 and up to 90 days. A logon 45 days ago gives 45.0 and is
                ' listed here.
                Case "01.19.02.09.03" '*** Number of Enabled AD User Accounts with Last Login within 1 - 3 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            ' The date is parsed once per entry into dtLogOnDate and then
                            ' subtracted from Now; IsDate above guarantees the parse.
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled entries whose last logon is 30–90 days old.
                Case "01.19.02.10.01" '*** Number of Disabled AD User Accounts with Last Login within 1 - 3 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' The bucket is above 90 and up to 180 days since the last logon.
                Case "01.19.02.11.03" '*** Number of Enabled AD User Accounts with Last Login within 3 - 6 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 90–180 day logon bucket.
                Case "01.19.02.12.01" '*** Number of Disabled AD User Accounts with Last Login within 3 - 6 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' No upper limit: any dated logon more than 180 days old is listed. Together the
                ' seven logon buckets (<=1, 1–7, 7–15, 15–30, 30–90, 90–180, >180) cover every
                ' dated entry exactly once per flag value.
                Case "01.19.02.13.04" '*** Number of Enabled AD User Accounts with Last Login more than 6 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 180 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Disabled entries whose last logon is more than 180 days old.
                Case "01.19.02.14.01" '*** Number of Disabled AD User Accounts with Last Login more than 6 Months ...
                    PrepareResultsLV()

                    Dim dtLogOnDate As DateTime
                    Dim strDateString As String = "0"
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        strDateString = GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)

                        '*** Check if "strDateString" is from type "DateTime" ...
                        If IsDate(strDateString) Then
                            '*** Convert "strDateString" and "Now" to DateTime ...
                            dtLogOnDate = Convert.ToDateTime(strDateString)
                            Dim TSVal = Now - dtLogOnDate

                            '*** Check the number of days since the last logon ...
                            If TSVal.TotalDays > 180 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter)
                            End If
                        End If
                    Next
                ' Exact complement of the date test used by the logon buckets: any entry whose
                ' GetLastLogOn text IsDate rejects is counted, whatever that text is. GetLastLogOn
                ' is called inline here, once per entry, and its result is not kept.
                Case "01.19.02.15.05" '*** Number of Enabled AD User Accounts with NEVER LOGON ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        '*** Check if the last logon is from type "DateTime" ...
                        If Not IsDate(GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)) AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose GetLastLogOn text is not a date. An entry is in this list
                ' or in one of the disabled logon buckets, never both.
                Case "01.19.02.16.01" '*** Number of Disabled AD User Accounts with NEVER LOGON ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        '*** Check if the last logon is from type "DateTime" ...
                        If Not IsDate(GetLastLogOn(objClUserAttributes.LASTLOGON, objClUserAttributes.LASTLOGONTIMESTAMP)) AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' LOGONHOURS text is split three ways: the literal all-F string, '0' or empty, and
                ' everything else. This case takes everything else. Or and And do not
                ' short-circuit, so Length is read even when the value already equals '0'.
                Case "01.20.02.01.01" '*** Number of Enabled AD User Accounts with Logon Hours NOT through ALL DAY ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' VB evaluates And and AndAlso at the same precedence from left to right,
                        ' so the grouping is (not all-F And not unset) AndAlso enabled.
                        If objClUserAttributes.LOGONHOURS <> "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" And
                            Not (objClUserAttributes.LOGONHOURS = "0" Or
                                objClUserAttributes.LOGONHOURS.Length = 0) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose LOGONHOURS is neither the all-F literal nor unset.
                Case "01.20.02.02.01" '*** Number of Disabled AD User Accounts with Logon Hours NOT through ALL DAY ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.LOGONHOURS <> "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" And
                            Not (objClUserAttributes.LOGONHOURS = "0" Or
                                objClUserAttributes.LOGONHOURS.Length = 0) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Exact text equality with the all-F literal. A value of any other length, or one
                ' differing in a single character, goes to the 'NOT through ALL DAY' group
                ' instead.
                Case "01.20.02.03.01" '*** Number of Enabled AD User Accounts with Logon Hours through ALL DAY ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.LOGONHOURS = "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose LOGONHOURS equals the all-F literal.
                Case "01.20.02.04.01" '*** Number of Disabled AD User Accounts with Logon Hours through ALL DAY ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.LOGONHOURS = "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' '0' and empty text both count as not identified. These entries are excluded from
                ' the 'NOT through ALL DAY' lists by the Not (...) clause there, so no entry is
                ' counted in two of the three groups.
                Case "01.20.02.05.02" '*** Number of Enabled AD User Accounts with Logon Hours NOT Identified ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Or evaluates both sides, so the Length read happens even for '0'; the
                        ' parentheses make sure the flag test applies to the whole Or.
                        If (objClUserAttributes.LOGONHOURS = "0" Or
                            objClUserAttributes.LOGONHOURS.Length = 0) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the unset-hours group.
                Case "01.20.02.06.02" '*** Number of Disabled AD User Accounts with Logon Hours NOT Identified ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If (objClUserAttributes.LOGONHOURS = "0" Or
                            objClUserAttributes.LOGONHOURS.Length = 0) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' MSNPALLOWDIALIN is used as a truth value. The 'NOT Remotely Allow' cases compare
                ' it with 0, so the two lists are complements for a numeric or Boolean property.
                Case "01.21.02.01.04" '*** Number of Enabled AD User Accounts Remotely Allow Dial-In ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MSNPALLOWDIALIN AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose dial-in property tests True.
                Case "01.21.02.02.04" '*** Number of Disabled AD User Accounts Remotely Allow Dial-In ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MSNPALLOWDIALIN AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Comparison with 0 catches False, or a numeric zero, and nothing else; it is the
                ' exact opposite of the truth test above.
                Case "01.21.02.03.02" '*** Number of Enabled AD User Accounts NOT Remotely Allow Dial-In ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MSNPALLOWDIALIN = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose dial-in property equals 0.
                Case "01.21.02.04.02" '*** Number of Disabled AD User Accounts NOT Remotely Allow Dial-In ...
                    PrepareResultsLV()
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MSNPALLOWDIALIN = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                Case "01.22.03.01.01" '*** Number of Enabled AD User Accounts with "Password Never Expired" NOT Selected ...
                    PrepareResultsLV("Password Expiration Date")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The plain And evaluates both flag reads; since neither has side effects,
                        ' the result equals what AndAlso would give.
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' Disabled entries with the never-expires flag clear.
                Case "01.22.03.02.01" '*** Number of Disabled AD User Accounts with "Password Never Expired" NOT Selected ...
                    PrepareResultsLV("Password Expiration Date")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' The never-expires flag must be exactly 1. The dated expiry buckets further down
                ' use <> 1 instead, so an entry with any other non-zero value would be in those
                ' buckets but in neither of these two lists.
                Case "01.22.03.03.05" '*** Number of Enabled AD User Accounts with "Password Never Expired" Selected ...
                    PrepareResultsLV("Password Expiration Date")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' Disabled entries with the never-expires flag at 1.
                Case "01.22.03.04.05" '*** Number of Disabled AD User Accounts with "Password Never Expired" Selected ...
                    PrepareResultsLV("Password Expiration Date")
                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' Requires the flag at 0 plus expiration text that is not '0' and that IsDate
                ' accepts. The inner And evaluates IsDate even for '0', which is harmless because
                ' IsDate only inspects the text.
                Case "01.22.03.05.01" '*** Number of Enabled AD User Accounts with a Password Expiration Date ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The parentheses group the two date tests so the whole pair is checked
                        ' only after the flag tests pass (AndAlso).
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            (objClUserAttributes.PASSWORDEXPIRATIONDATE <> "0" And
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE)) Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' Disabled counterpart of the 'has a real expiration date' list.
                Case "01.22.03.06.01" '*** Number of Disabled AD User Accounts with a Password Expiration Date ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            (objClUserAttributes.PASSWORDEXPIRATIONDATE <> "0" And
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE)) Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' IsDate returns a Boolean, and False compares equal to 0, so '= 0' means 'not a
                ' date'. With the '= "0"' test this is the exact complement of the previous pair's
                ' date condition, so every entry with the flag at 0 lands in one of the two lists.
                Case "01.22.03.07.05" '*** Number of Enabled AD User Accounts without a Password Expiration Date ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Or evaluates both halves; an entry holding '0' passes on the first half
                        ' whatever IsDate returns.
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            (objClUserAttributes.PASSWORDEXPIRATIONDATE = "0" Or
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) = 0) Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' Disabled entries with the flag at 0 and no usable expiration date.
                Case "01.22.03.08.05" '*** Number of Disabled AD User Accounts without a Password Expiration Date ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 And
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            (objClUserAttributes.PASSWORDEXPIRATIONDATE = "0" Or
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) = 0) Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                        End If
                    Next
                ' The flag test here is <> 1, not = 0, so any value other than 1 passes. The date
                ' is converted once into dtPasswordExpirationDate for the year check and again for
                ' the span; both read the same text, so they give the same value. Unlike the two
                ' lists just above, '0' is not excluded by name and only drops out if IsDate
                ' rejects it.
                Case "01.22.03.09.03" '*** Number of Enabled AD User Accounts with valid Password Expiration Date within 1 Day ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            ' Dates with a year below 1700 are skipped in every expiry and expired
                            ' bucket of this group, so such entries appear in none of them.
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                ' TSVal is expiry minus Now, so a future expiry is positive. This
                                ' bucket runs from 0 to 1 inclusive at both ends: an expiry 12
                                ' hours ahead gives 0.5 and is listed, and one exactly at Now
                                ' (0.0) counts here, not in the 'expired' list.
                                If TSVal.TotalDays >= 0 And TSVal.TotalDays <= 1 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 0–1 day expiry bucket, with the same year floor and
                ' <> 1 flag rule.
                Case "01.22.03.10.01" '*** Number of Disabled AD User Accounts with valid Password Expiration Date within 1 Day ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                ' The disabled flag is checked only after the date work, so every
                                ' entry that passes IsDate is converted twice before the flag can
                                ' reject it.
                                If TSVal.TotalDays >= 0 And TSVal.TotalDays <= 1 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days before expiry. An expiry three days ahead
                ' gives 3.0 and is listed here.
                Case "01.22.03.11.02" '*** Number of Enabled AD User Accounts with valid Password Expiration Date within 1 - 7 Days ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled entries whose password expires 1–7 days from now.
                Case "01.22.03.12.01" '*** Number of Disabled AD User Accounts with valid Password Expiration Date within 1 - 7 Days ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days before expiry; day 30 itself is the last
                ' one included.
                Case "01.22.03.13.02" '*** Number of Enabled AD User Accounts with valid Password Expiration Date within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 7–30 day expiry bucket.
                Case "01.22.03.14.01" '*** Number of Disabled AD User Accounts with valid Password Expiration Date within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' No upper limit: every valid expiry more than 30 days ahead lands here. The four
                ' future buckets ([0,1], (1,7], (7,30], >30) leave no gaps between them.
                Case "01.22.03.15.01" '*** Number of Enabled AD User Accounts with valid Password Expiration Date after 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled entries whose password expires more than 30 days ahead.
                Case "01.22.03.16.01" '*** Number of Disabled AD User Accounts with valid Password Expiration Date after 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays > 30 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' The expired side uses negative spans. This bucket is from -1 up to but not
                ' including 0, so a password that expired 6 hours ago gives -0.25 and is listed,
                ' while 0.0 belongs to the 'within 1 Day' future bucket.
                Case "01.22.03.17.01" '*** Number of Enabled AD User Accounts with Password Expired within 1 Day ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                ' Boundaries on this side are inclusive at the far end and
                                ' exclusive at the near end: exactly -1.0 counts here, and -1.01
                                ' goes to the next bucket.
                                If TSVal.TotalDays >= -1 And TSVal.TotalDays < 0 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled counterpart of the expired-within-a-day bucket.
                Case "01.22.03.18.01" '*** Number of Disabled AD User Accounts with Password Expired within 1 Day ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays >= -1 And TSVal.TotalDays < 0 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' The bucket is -7 up to but not including -1. A password that expired three days
                ' ago gives -3.0 and lands here.
                Case "01.22.03.19.02" '*** Number of Enabled AD User Accounts with Password Expired within 1 - 7 Days ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays >= -7 And TSVal.TotalDays < -1 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled entries whose password expired 1–7 days ago.
                Case "01.22.03.20.01" '*** Number of Disabled AD User Accounts with Password Expired within 1 - 7 Days ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays >= -7 And TSVal.TotalDays < -1 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' The bucket is -30 up to but not including -7. An expiry 20 days in the past
                ' gives -20 and is listed.
                Case "01.22.03.21.03" '*** Number of Enabled AD User Accounts with Password Expired within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays >= -30 And TSVal.TotalDays < -7 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 7–30 days expired bucket.
                Case "01.22.03.22.01" '*** Number of Disabled AD User Accounts with Password Expired within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays >= -30 And TSVal.TotalDays < -7 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Everything below -30, with no lower limit apart from the year-1700 floor applied
                ' above. Together with the future buckets, the eight windows cover every valid
                ' expiry exactly once.
                Case "01.22.03.23.04" '*** Number of Enabled AD User Accounts with Password Expired more than 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays < -30 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Disabled entries whose password expired more than 30 days ago.
                Case "01.22.03.24.01" '*** Number of Disabled AD User Accounts with Password Expired more than 1 Month ...
                    PrepareResultsLV("Password Expiration Date")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD <> 1 AndAlso
                            IsDate(objClUserAttributes.PASSWORDEXPIRATIONDATE) Then
                            Dim dtPasswordExpirationDate As DateTime = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE)
                            If dtPasswordExpirationDate.Year >= 1700 Then
                                Dim TSVal As TimeSpan
                                'Get number of days between Now and Password Expiration Date
                                TSVal = Convert.ToDateTime(objClUserAttributes.PASSWORDEXPIRATIONDATE) - Now

                                If TSVal.TotalDays < -30 AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                    intUsersCounter += 1
                                    PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Expiration Date")
                                End If
                            End If
                        End If
                    Next
                ' Skips PWDLASTSET '0', which the must-change and NOT SET cases handle, and any
                ' text IsDate rejects. Age is Now minus the stored moment, so a value later than
                ' Now gives a negative span and also falls in this first bucket. The seven buckets
                ' are <=1, 1–7, 7–30, 30–90, 90–180, 180–365 and over 365 days.
                Case "01.23.03.01.01" '*** Number of Enabled AD User Accounts with Password Last Set within 1 Day ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' AndAlso stops at '0', so IsDate and the conversion below run only for
                        ' other text.
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            ' The text is converted inline; IsDate just above ensures
                            ' Convert.ToDateTime gets parseable input.
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled entries whose password was set within the last day, with the same open
                ' lower bound.
                Case "01.23.03.02.01" '*** Number of Disabled AD User Accounts with Password Last Set within 1 Day ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days since the password was set. A value 4
                ' days old gives 4.0 and is listed.
                Case "01.23.03.03.01" '*** Number of Enabled AD User Accounts with Password Set within 1 - 7 Days ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 1–7 day bucket.
                Case "01.23.03.04.01" '*** Number of Disabled AD User Accounts with Password Set within 1 - 7 Days ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days since the password was set.
                Case "01.23.03.05.01" '*** Number of Enabled AD User Accounts with Password Set within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled entries with a password set 7–30 days ago.
                Case "01.23.03.06.01" '*** Number of Disabled AD User Accounts with Password Set within 1 Week - 1 Month ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' The bucket is above 30 and up to 90 days. A password set 60 days ago gives 60.0
                ' and is listed here.
                Case "01.23.03.07.01" '*** Number of Enabled AD User Accounts with Password Set between 1 Month and 3 Months ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 30–90 day bucket.
                Case "01.23.03.08.01" '*** Number of Disabled AD User Accounts with Password Set between 1 Month and 3 Months ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' The bucket is above 90 and up to 180 days since the password was set.
                Case "01.23.03.09.03" '*** Number of Enabled AD User Accounts with Password Set between 3 Months and 6 Months ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled entries with a password set 90–180 days ago.
                Case "01.23.03.10.01" '*** Number of Disabled AD User Accounts with Password Set between 3 Months and 6 Months ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' The bucket is above 180 and up to 365 days. A fixed 365 is used, so a year is
                ' always 365 days here, whatever the calendar.
                Case "01.23.03.11.04" '*** Number of Enabled AD User Accounts with Password Set between 6 Month and 1 Year ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 180 And TSVal.TotalDays <= 365 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 180–365 day bucket.
                Case "01.23.03.12.01" '*** Number of Disabled AD User Accounts with Password Set between 6 Month and 1 Year ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 180 And TSVal.TotalDays <= 365 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Anything more than 365 days old, with no upper limit. A password set 400 days
                ' ago gives 400.0 and lands here.
                Case "01.23.03.13.05" '*** Number of Enabled AD User Accounts with Password Set More Than 1 Year ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 365 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Disabled entries with a password set more than 365 days ago.
                Case "01.23.03.14.01" '*** Number of Disabled AD User Accounts with Password Set More Than 1 Year ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET <> "0" AndAlso
                            IsDate(objClUserAttributes.PWDLASTSET) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.PWDLASTSET)

                            If TSVal.TotalDays > 365 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' PWDLASTSET exactly '0' with the never-expires flag at 0. The enabled variant
                ' passes an empty fourth argument and the text 'User Must Change Password at Next
                ' Logon' as a fifth argument to PutInfoInLV. The disabled variant below passes
                ' only the column title.
                Case "01.23.03.15.01" '*** Number of Enabled AD User Accounts with "User Must Change Password at Next Logon" ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' All three tests must hold, and AndAlso stops at the first that fails, so
                        ' the flags are read only for '0' entries.
                        If objClUserAttributes.PWDLASTSET = "0" AndAlso
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set", "", "User Must Change Password at Next Logon")
                        End If
                    Next
                ' Disabled entries with PWDLASTSET '0' and the flag at 0. The PutInfoInLV call
                ' here takes only the column title, unlike the enabled case.
                Case "01.23.03.16.01" '*** Number of Disabled AD User Accounts with "User Must Change Password at Next Logon" ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PWDLASTSET = "0" AndAlso
                            objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                        End If
                    Next
                ' There are two routes into this list. One is '0' with the never-expires flag at
                ' 1; the '0' entries with the flag at 0 belong to the must-change case above. The
                ' other is any other text that IsDate rejects. Both routes add the same row with
                ' the extra 'Attribute Not Set' text.
                Case "01.23.03.17.03" '*** Number of Enabled AD User Accounts with "NOT SET" is selected ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Splitting on '0' first means IsDate is never consulted for that value;
                        ' '0' entries are decided only by the flag.
                        If objClUserAttributes.PWDLASTSET = "0" Then
                            ' The flag must be exactly 1 here. A '0' entry whose flag holds some
                            ' other non-zero value lands in neither this list nor the must-change
                            ' list.
                            If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set", "", "Attribute Not Set")
                            End If
                        Else
                            ' This branch is reached only for values other than '0'. These are
                            ' exactly the entries the dated PWDLASTSET buckets skip.
                            If Not IsDate(objClUserAttributes.PWDLASTSET) AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set", "", "Attribute Not Set")
                            End If
                        End If
                    Next
                ' Disabled version of the NOT SET split. Its PutInfoInLV calls pass only the
                ' column title, without the 'Attribute Not Set' text used in the enabled case.
                Case "01.23.03.18.03" '*** Number of Disabled AD User Accounts with "NOT SET" is selected ...
                    PrepareResultsLV("Password Last Set")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' The same '0'-first split as in the enabled case, so each disabled entry
                        ' takes at most one of the two routes.
                        If objClUserAttributes.PWDLASTSET = "0" Then
                            If objClUserAttributes.UAC_17_DONT_EXPIRE_PASSWORD = 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        Else
                            If Not IsDate(objClUserAttributes.PWDLASTSET) AndAlso
                                    objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Password Last Set")
                            End If
                        End If
                    Next
                ' Only ADMINCOUNT exactly 1 counts. The Non-Administrator cases use <> 1, so 0, 2
                ' or any other value goes there and every entry is in one group or the other.
                Case "01.04.03.01.03" '*** Number of Enabled AD Administrator Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ADMINCOUNT = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with ADMINCOUNT equal to 1.
                Case "01.04.03.02.03" '*** Number of Disabled AD Administrator Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ADMINCOUNT = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' The <> 1 test is the complement of the administrator cases above.
                Case "01.04.03.03.01" '*** Number of Enabled AD Non-Administrator Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ADMINCOUNT <> 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose ADMINCOUNT is anything but 1.
                Case "01.04.03.04.01" '*** Number of Disabled AD Non-Administrator Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.ADMINCOUNT <> 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' The 'Managed Objects' column is added. The filter only requires non-empty
                ' MANAGEDOBJECTS text and does not count the objects.
                Case "01.10.01.01.03" '*** Number of Enabled AD User Accounts with Managed Objects ...
                    PrepareResultsLV("Managed Objects")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' Length is read directly on the property, so the text must be present
                        ' (possibly empty) for each entry.
                        If objClUserAttributes.MANAGEDOBJECTS.Length > 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Managed Objects")
                        End If
                    Next
                ' Disabled counterpart of the managed-objects list.
                Case "01.10.01.02.02" '*** Number of Disabled AD User Accounts with Managed Objects ...
                    PrepareResultsLV("Managed Objects")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.MANAGEDOBJECTS.Length > 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Managed Objects")
                        End If
                    Next
                ' UAC_12_INTERDOMAIN_TRUST_ACCOUNT must be exactly 1; nothing else about the
                ' account is checked.
                Case "01.11.04.01.04" '*** Number of Enabled AD Inter-Domain Trust Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_12_INTERDOMAIN_TRUST_ACCOUNT = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the inter-domain trust flag at 1.
                Case "01.11.04.02.04" '*** Number of Disabled AD Inter-Domain Trust Accounts ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_12_INTERDOMAIN_TRUST_ACCOUNT = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' The single flag UAC_20_TRUSTED_FOR_DELEGATION at exactly 1, plus the enabled
                ' test.
                Case "01.12.03.01.03" '*** Number of Enabled AD User Trusted for Delegation Account ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_20_TRUSTED_FOR_DELEGATION = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the delegation flag list.
                Case "01.12.03.02.03" '*** Number of Disabled AD User Trusted for Delegation Account ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_20_TRUSTED_FOR_DELEGATION = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' UAC_21_NOT_DELEGATED at 1. The code never crosses this flag with UAC_20, so one
                ' entry may appear in both this list and the one above.
                Case "01.13.02.01.02" '*** Number of Enabled AD User Accounts Not Delegated ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_21_NOT_DELEGATED = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with UAC_21_NOT_DELEGATED at 1.
                Case "01.13.02.02.02" '*** Number of Disabled AD User Accounts Not Delegated ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_21_NOT_DELEGATED = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION at exactly 1 with the enabled test.
                Case "01.14.03.01.03" '*** Number of Enabled AD User Accounts Trusted to Authenticate for Delegation ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the UAC_25 list.
                Case "01.14.03.02.03" '*** Number of Disabled AD User Accounts Trusted to Authenticate for Delegation ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' UAC_19_SMARTCARD_REQUIRED at exactly 1 with the enabled test.
                Case "01.15.01.01.01" '*** Number of Enabled AD User Accounts with Smart Card Required ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_19_SMARTCARD_REQUIRED = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with the smart card flag at 1.
                Case "01.15.01.02.01" '*** Number of Disabled AD User Accounts with Smart Card Required ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_19_SMARTCARD_REQUIRED = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' UAC_23_DONT_REQ_PREAUTH at exactly 1 with the enabled test.
                Case "01.16.04.01.04" '*** Number of Enabled AD User Accounts without Kerberos Pre-Authentication ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_23_DONT_REQ_PREAUTH = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the pre-authentication flag list.
                Case "01.16.04.02.04" '*** Number of Disabled AD User Accounts without Kerberos Pre-Authentication ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_23_DONT_REQ_PREAUTH = 1 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Unlike the other date groups, there is no '0' pre-check: any BADPASSWORDTIME
                ' text that IsDate accepts is timed. Age is Now minus that moment, and this bucket
                ' is <= 1 day with no lower limit. The four buckets are <=1, 1–7, 7–30 and over 30
                ' days.
                Case "01.24.04.01.04" '*** Number of Enabled AD User Accounts with Bad Password Attempt within 1 Day ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            ' The conversion is safe to reach only because IsDate was checked
                            ' first on the same text.
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' Disabled entries whose last bad password attempt is within a day, or stamped
                ' after Now.
                Case "01.24.04.02.04" '*** Number of Disabled AD User Accounts with Bad Password Attempt within 1 Day ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days since the last bad attempt. An attempt 2
                ' days ago gives 2.0 and is listed.
                Case "01.24.04.03.04" '*** Number of Enabled AD User Accounts with Bad Password Attempt within 1 - 7 Days ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 1–7 day bad-attempt bucket.
                Case "01.24.04.04.04" '*** Number of Disabled AD User Accounts with Bad Password Attempt within 1 - 7 Days ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days since the last bad attempt.
                Case "01.24.04.05.03" '*** Number of Enabled AD User Accounts with Bad Password Attempt within 1 Week - 1 Month ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' Disabled entries whose last bad attempt is 7–30 days old.
                Case "01.24.04.06.03" '*** Number of Disabled AD User Accounts with Bad Password Attempt within 1 Week - 1 Month ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' Anything more than 30 days old, with no upper limit.
                Case "01.24.04.07.02" '*** Number of Enabled AD User Accounts with Bad Password Attempt more than 1 Month ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the over-30-days bad-attempt bucket.
                Case "01.24.04.08.02" '*** Number of Disabled AD User Accounts with Bad Password Attempt more than 1 Month ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.BADPASSWORDTIME) Then
                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.BADPASSWORDTIME)

                            If TSVal.TotalDays > 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                            End If
                        End If
                    Next
                ' The complement of the four bad-attempt buckets: any BADPASSWORDTIME text that
                ' IsDate rejects. The same two columns are still added, so rows here show whatever
                ' text and count are stored.
                Case "01.24.04.09.01" '*** Number of Enabled AD User Accounts without Bad Password Attempt Time ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.BADPASSWORDTIME) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                        End If
                    Next
                ' Disabled entries whose bad-attempt time is not a date.
                Case "01.24.04.10.01" '*** Number of Disabled AD User Accounts without Bad Password Attempt Time ...
                    PrepareResultsLV("Last Attempt", "Number of Attempts")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.BADPASSWORDTIME) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Last Attempt", "Number of Attempts")
                        End If
                    Next
                ' BADPWDCOUNT above 0 is the only test; the attempt time is not checked. The two
                ' column titles are given in the reverse order from the bad-attempt cases, and
                ' PutInfoInLV gets that same reversed order.
                Case "01.25.05.01.05" '*** Number of Enabled AD User Accounts with Bad Password Count ...
                    PrepareResultsLV("Number of Attempts", "Last Attempt")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        ' A negative count would fail this test as well as a zero one.
                        If objClUserAttributes.BADPWDCOUNT > 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Number of Attempts", "Last Attempt")
                        End If
                    Next
                ' Disabled entries with a positive bad password count, using the same reversed
                ' column order.
                Case "01.25.05.02.05" '*** Number of Disabled AD User Accounts with Bad Password Count ...
                    PrepareResultsLV("Number of Attempts", "Last Attempt")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.BADPWDCOUNT > 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Number of Attempts", "Last Attempt")
                        End If
                    Next
                Case "01.25.05.03" '*** Number of AD User Accounts with Failed LogOn Information ...
                ' UAC_06_PASSWD_NOTREQD at exactly 1 with the enabled test.
                Case "01.26.05.01.05" '*** Number of Enabled AD User Accounts without Password Required ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_06_PASSWD_NOTREQD = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the password-not-required list.
                Case "01.26.05.02.05" '*** Number of Disabled AD User Accounts without Password Required ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_06_PASSWD_NOTREQD = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' USERCANCHANGEPASSWORD equal to 0 is the whole test. Any other value, including a
                ' truth value that converts to non-zero, keeps the entry out.
                Case "01.27.04.01.04" '*** Number of Enabled AD Users with Password Cannot be Changed ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERCANCHANGEPASSWORD = 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with USERCANCHANGEPASSWORD at 0.
                Case "01.27.04.02.04" '*** Number of Disabled AD Users with Password Cannot be Changed ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERCANCHANGEPASSWORD = 0 AndAlso objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED at exactly 1 with the enabled test.
                Case "01.28.05.01.05" '*** Number of Enabled AD User Accounts with Store Password using Reversible Encryption Selected ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the reversible-encryption list.
                Case "01.28.05.02.05" '*** Number of Disabled AD User Accounts with Store Password using Reversible Encryption Selected ...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = 1 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' The 01.29 cases test for empty text with Length = 0, without Trim. A value made
                ' only of spaces therefore counts as present. CN must be a non-Nothing string for
                ' Length to be read.
                Case "01.29.01.01.02" '*** Number of Enabled AD User Accounts Without CN Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.CN.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with empty CN.
                Case "01.29.01.02.02" '*** Number of Disabled AD User Accounts Without CN Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.CN.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty DISPLAYNAME, under the same no-Trim rule as the other attribute presence
                ' checks.
                Case "01.29.01.03.03" '*** Number of Enabled AD User Accounts Without DISPLAYNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.DISPLAYNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the empty-DISPLAYNAME list.
                Case "01.29.01.04.03" '*** Number of Disabled AD User Accounts Without DISPLAYNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.DISPLAYNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty NAME text, checked by Length alone.
                Case "01.29.01.05.02" '*** Number of Enabled AD User Accounts Without NAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.NAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with empty NAME.
                Case "01.29.01.06.02" '*** Number of Disabled AD User Accounts Without NAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.NAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty OBJECTCATEGORY text, checked by Length alone.
                Case "01.29.02.07.03" '*** Number of Enabled AD User Accounts Without OBJECTCATEGORY Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTCATEGORY.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the empty-OBJECTCATEGORY list.
                Case "01.29.02.08.03" '*** Number of Disabled AD User Accounts Without OBJECTCATEGORY Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTCATEGORY.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty OBJECTCLASS text, checked by Length alone.
                Case "01.29.02.09.03" '*** Number of Enabled AD User Accounts Without OBJECTCLASS Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTCLASS.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with empty OBJECTCLASS.
                Case "01.29.02.10.03" '*** Number of Disabled AD User Accounts Without OBJECTCLASS Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTCLASS.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty OBJECTSID text. The failed-logon path matches users by ObjectGUID, so
                ' entries listed here can still be matched there.
                Case "01.29.04.11.04" '*** Number of Enabled AD User Accounts Without OBJECTSID Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTSID.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the empty-OBJECTSID list.
                Case "01.29.04.12.04" '*** Number of Disabled AD User Accounts Without OBJECTSID Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.OBJECTSID.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' PRIMARYGROUPID is tested with Length, so here it is held as text rather than a
                ' number.
                Case "01.29.04.13.04" '*** Number of Enabled AD User Accounts Without PRIMARYGROUPID Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PRIMARYGROUPID.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with empty PRIMARYGROUPID text.
                Case "01.29.04.14.04" '*** Number of Disabled AD User Accounts Without PRIMARYGROUPID Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.PRIMARYGROUPID.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty SAMACCOUNTNAME text, checked by Length alone.
                Case "01.29.03.15.04" '*** Number of Enabled AD User Accounts Without SAMACCOUNTNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the empty-SAMACCOUNTNAME list.
                Case "01.29.03.16.04" '*** Number of Disabled AD User Accounts Without SAMACCOUNTNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Length = 0 without Trim. A whitespace-only SAMACCOUNTTYPE is counted by the
                ' 01.17 'Unidentified' cases, which trim first, but not here.
                Case "01.29.02.17.02" '*** Number of Enabled AD User Accounts Without SAMACCOUNTTYPE Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries whose SAMACCOUNTTYPE text has zero length.
                Case "01.29.02.18.02" '*** Number of Disabled AD User Accounts Without SAMACCOUNTTYPE Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.SAMACCOUNTTYPE.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' USERACCOUNTCONTROL is compared with the number 0 rather than tested for length.
                ' UAC_02_ACCOUNTDISABLE is still read as its own property, so both values must
                ' agree for an entry to appear.
                Case "01.29.05.19.05" '*** Number of Enabled AD User Accounts Without USERACCOUNTCONTROL Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERACCOUNTCONTROL = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled counterpart of the zero USERACCOUNTCONTROL list.
                Case "01.29.05.20.05" '*** Number of Disabled AD User Accounts Without USERACCOUNTCONTROL Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERACCOUNTCONTROL = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Empty USERPRINCIPALNAME text, checked by Length alone.
                Case "01.29.03.21.03" '*** Number of Enabled AD User Accounts Without USERPRINCIPALNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERPRINCIPALNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                ' Disabled entries with empty USERPRINCIPALNAME.
                Case "01.29.03.22.03" '*** Number of Disabled AD User Accounts Without USERPRINCIPALNAME Attribute...
                    PrepareResultsLV()

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If objClUserAttributes.USERPRINCIPALNAME.Length = 0 AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter)
                        End If
                    Next
                '*********************************
                '*************************************
                '*****  MODERATE RISK Findings   *****
                '*************************************
                Case "01.30.02.01.02" '*** Number of Enabled AD User Accounts Created within 1 Day ...
                    ' The 'Created' column is added. Only WHENCREATED text that IsDate accepts is
                    ' timed, and age is Now minus that moment, so this bucket (<= 1 day) also
                    ' takes creation times later than Now. The six buckets are <=1, 1–7, 7–30,
                    ' 30–90, 90–180 and over 180 days.
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            ' Each dated entry is converted once; no value from a previous entry
                            ' is reused.
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled entries created within the last day, with the same open lower bound.
                Case "01.30.02.02.02" '*** Number of Disabled AD User Accounts Created within 1 Day ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days since creation. An account created 5 days
                ' ago gives 5.0 and is listed.
                Case "01.30.02.03.02" '*** Number of Enabled AD User Accounts Created within 1 - 7 Days ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 1–7 day creation bucket.
                Case "01.30.02.04.02" '*** Number of Disabled AD User Accounts Created within 1 - 7 Days ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days since creation.
                Case "01.30.02.05.01" '*** Number of Enabled AD User Accounts Created within 1 Week - 1 Month ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled entries created 7–30 days ago.
                Case "01.30.02.06.01" '*** Number of Disabled AD User Accounts Created within 1 Week - 1 Month ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' The bucket is above 30 and up to 90 days since creation.
                Case "01.30.02.07.01" '*** Number of Enabled AD User Accounts Created within 1 Month - 3 Months ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 30–90 day creation bucket.
                Case "01.30.02.08.01" '*** Number of Disabled AD User Accounts Created within 1 Month - 3 Months ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' The bucket is above 90 and up to 180 days since creation.
                Case "01.30.02.09.01" '*** Number of Enabled AD User Accounts Created within 3 Months - 6 Months ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled entries created 90–180 days ago.
                Case "01.30.02.10.01" '*** Number of Disabled AD User Accounts Created within 3 Months - 6 Months ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Anything created more than 180 days ago, with no upper limit; together the six
                ' buckets cover every dated entry once.
                Case "01.30.02.11.01" '*** Number of Enabled AD User Accounts Created more than 6 Months Ago ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the over-180-days creation bucket.
                Case "01.30.02.12.01" '*** Number of Disabled AD User Accounts Created more than 6 Months Ago ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCREATED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCREATED)

                            If TSVal.TotalDays > 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Created")
                            End If
                        End If
                    Next
                ' Entries whose WHENCREATED text IsDate rejects, the exact complement of the dated
                ' creation buckets. The row gets the extra 'Attribute Not Set' text after an empty
                ' fourth argument.
                Case "01.30.02.13.03" '*** Number of Enabled AD User Accounts with "CREATION" is selected ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.WHENCREATED) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Created", "", "Attribute Not Set")
                        End If
                    Next
                ' Disabled entries without a parseable creation date, with the same 'Attribute Not
                ' Set' text as the enabled case.
                Case "01.30.02.14.03" '*** Number of Disabled AD User Accounts with "CREATION" is selected ...
                    PrepareResultsLV("Created")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.WHENCREATED) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Created", "", "Attribute Not Set")
                        End If
                    Next
                ' The same six-bucket scheme, applied to WHENCHANGED with the 'Changed' column.
                ' Age is Now minus the change moment, so a future stamp lands in this first
                ' bucket.
                Case "01.31.02.01.02" '*** Number of Enabled AD User Accounts Changed within 1 Day ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            ' IsDate just above ensures this conversion receives parseable text.
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled entries changed within the last day.
                Case "01.31.02.02.02" '*** Number of Disabled AD User Accounts Changed within 1 Day ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays <= 1 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' The bucket is above 1 and up to 7 days since the last change.
                Case "01.31.02.03.02" '*** Number of Enabled AD User Accounts Changed within 1 - 7 Days ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 1–7 day change bucket.
                Case "01.31.02.04.02" '*** Number of Disabled AD User Accounts Changed within 1 - 7 Days ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 1 And TSVal.TotalDays <= 7 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' The bucket is above 7 and up to 30 days since the last change. A change 14 days
                ' ago gives 14.0 and is listed.
                Case "01.31.02.05.01" '*** Number of Enabled AD User Accounts Changed within 1 Week - 1 Month ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled entries changed 7–30 days ago.
                Case "01.31.02.06.01" '*** Number of Disabled AD User Accounts Changed within 1 Week - 1 Month ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 7 And TSVal.TotalDays <= 30 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' The bucket is above 30 and up to 90 days since the last change.
                Case "01.31.02.07.01" '*** Number of Enabled AD User Accounts Changed within 1 Month - 3 Months ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the 30–90 day change bucket.
                Case "01.31.02.08.01" '*** Number of Disabled AD User Accounts Changed within 1 Month - 3 Months ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 30 And TSVal.TotalDays <= 90 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' The bucket is above 90 and up to 180 days since the last change.
                Case "01.31.02.09.01" '*** Number of Enabled AD User Accounts Changed within 3 Months - 6 Months ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled entries changed 90–180 days ago.
                Case "01.31.02.10.01" '*** Number of Disabled AD User Accounts Changed within 3 Months - 6 Months ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 90 And TSVal.TotalDays <= 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Anything changed more than 180 days ago, with no upper limit.
                Case "01.31.02.11.01" '*** Number of Enabled AD User Accounts Changed more than 6 Months Ago ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Disabled counterpart of the over-180-days change bucket.
                Case "01.31.02.12.01" '*** Number of Disabled AD User Accounts Changed more than 6 Months Ago ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If IsDate(objClUserAttributes.WHENCHANGED) Then

                            Dim TSVal As TimeSpan
                            TSVal = Now - Convert.ToDateTime(objClUserAttributes.WHENCHANGED)

                            If TSVal.TotalDays > 180 AndAlso
                                objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                                intUsersCounter += 1
                                PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed")
                            End If
                        End If
                    Next
                ' Entries whose WHENCHANGED text IsDate rejects, the complement of the change
                ' buckets, shown with the 'Attribute Not Set' text.
                Case "01.31.02.13.03" '*** Number of Enabled AD User Accounts with "CHANGED" is selected ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.WHENCHANGED) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed", "", "Attribute Not Set")
                        End If
                    Next
                ' Disabled entries without a parseable change date, with the same extra text.
                Case "01.31.02.14.03" '*** Number of Disabled AD User Accounts with "CHANGED" is selected ...
                    PrepareResultsLV("Changed")

                    For Each objClUserAttributes As ClassUserAttributes In lstClUserAttributes
                        If Not IsDate(objClUserAttributes.WHENCHANGED) AndAlso
                            objClUserAttributes.UAC_02_ACCOUNTDISABLE = 1 Then
                            intUsersCounter += 1
                            PutInfoInLV(objClUserAttributes, intUsersCounter, "Changed", "", "Attribute Not Set")
                        End If
                    Next
            End Select

            If strTestID.StartsWith("01.25.05.03") Then '*** Number of AD User Accounts with Failed LogOn Information in Time ...
                ' A spare form instance is made only to hold the period key. Its FindIndexBy
                ' methods read that key from their own instance, which lets them act as
                ' single-argument predicates for FindIndex.
                Dim objFrmUsersTestResults As New FrmUsersTestResults
                ' Splitting on '.' means the period text itself must not contain a dot; a dot
                ' would push part of it into a fifth element, which is never read.
                Dim strTimeString() As String = strTestID.Split("."c)
                ' Substring(2) drops the two characters of '03'. For the bare ID the result is
                ' empty, and that empty key then goes through the one-part path below.
                objFrmUsersTestResults.strStartTimeString = strTimeString(3).Substring(2)

                '*** Get "strStartTimeString" and Store it in the "strTimeArr" Array ...
                Dim strTimeArr() As String = objFrmUsersTestResults.strStartTimeString.Split("-"c)
                ' -1 is the value FindIndex returns when no entry matches. The indexing that
                ' follows uses it as it stands, so a period with no stored entry throws, goes to
                ' the Catch, and skips the column-width adjustment.
                Dim Index As Integer = -1
                ' It stays Nothing when the period splits into more than four parts. The For Each
                ' below then throws, and the error goes to the Catch.
                Dim lstClFailedLogOnUserInformation As List(Of ClassFailedLogOnUserInformation) = Nothing

                '*** Get "strTimeArr" Length. It could be "1, 2, 3 or 4" from "YYYY, YYYY-MM, YYYY-MM-DD, YYYY-MM-DD-HH" Format ...
                Select Case strTimeArr.Length
                    ' One part means a year key. Splitting an empty string also yields one
                    ' element, so the bare ID takes this branch with an empty key.
                    Case 1 '*** "YYYY" Case ...
                        '*** Get Failed LogOn Info "Year" ...
                        Index = ClAllFailedLogOnInformation.lstClFailedLogOnByYear.FindIndex(AddressOf objFrmUsersTestResults.FindIndexByYear)
                        '*** Retrieve All "Year" Users' Names and SIDs who has Failed LogOnInfo ...
                        lstClFailedLogOnUserInformation = ClAllFailedLogOnInformation.lstClFailedLogOnByYear(Index).lstClFailedLogOnUserInformation
                    ' Two parts, 'YYYY-MM', select the year-month list. The match is by text, so
                    ' the key must be written in exactly the stored form.
                    Case 2 '*** "YYYY-MM" Case ...
                        '*** Get Failed LogOn Info "Year-Month" ...
                        Index = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonth.FindIndex(AddressOf objFrmUsersTestResults.FindIndexByYearMonth)
                        '*** Retrieve All "Year-Month" Users' Names and SIDs who has Failed LogOnInfo ...
                        lstClFailedLogOnUserInformation = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonth(Index).lstClFailedLogOnUserInformation
                    ' Three parts, 'YYYY-MM-DD', select the day list.
                    Case 3 '*** "YYYY-MM-DD" Case ...
                        '*** Get Failed LogOn Info "Year-Month-Day" ...
                        Index = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDay.FindIndex(AddressOf objFrmUsersTestResults.FindIndexByYearMonthDay)
                        '*** Retrieve All "Year-Month-Day" Users' Names and SIDs who has Failed LogOnInfo ...
                        lstClFailedLogOnUserInformation = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDay(Index).lstClFailedLogOnUserInformation
                    ' Four parts, 'YYYY-MM-DD-HH', select the hour list; this is the most detailed
                    ' period the code supports.
                    Case 4 '*** "YYYY-MM-DD-HH" Case ...
                        '*** Get Failed LogOn Info "Year-Month-Day-Hour" ...
                        Index = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDayHour.FindIndex(AddressOf objFrmUsersTestResults.FindIndexByYearMonthDayHour)
                        '*** Retrieve All "Year-Month-Day-Hour" Users' Names and SIDs who has Failed LogOnInfo ...
                        lstClFailedLogOnUserInformation = ClAllFailedLogOnInformation.lstClFailedLogOnByYearMonthDayHour(Index).lstClFailedLogOnUserInformation
                End Select

                ' A separate layout is used for failed logon rows, and these rows go through
                ' PutFailedLogOnInfoInLV instead of PutInfoInLV.
                PrepareResultsLVForFailedLogOnInfo()
                ' The rows follow the order of the selected bucket's list, not the order of
                ' lstClUserAttributes.
                For Each objClFailedLogOnUserInformation As ClassFailedLogOnUserInformation In lstClFailedLogOnUserInformation
                    ' Another spare form instance per entry carries the failed logon record, so
                    ' that FindObjectIndexBySID can compare against it when passed to FindIndex.
                    Dim objFrmUser As New FrmUsersTestResults
                    objFrmUser.objClFailedLogOn_Information = objClFailedLogOnUserInformation
                    Dim Index2 As Integer = -1
                    ' The search is linear over lstClUserAttributes for every failed logon entry.
                    ' For the same entry it stops at the first user with an equal ObjectGUID.
                    Index2 = lstClUserAttributes.FindIndex(AddressOf objFrmUser.FindObjectIndexBySID)
                    ' Entries with no matching user are skipped without using up a row number, so
                    ' the numbers stay consecutive.
                    If Index2 >= 0 Then
                        intUsersCounter += 1
                        ' The record is read back from the spare instance, which is the same
                        ' object assigned just above.
                        PutFailedLogOnInfoInLV(lstClUserAttributes(Index2), objFrmUser.objClFailedLogOn_Information, intUsersCounter)
                    End If
                Next
            End If
            ' Reached for every ID that did not throw, including IDs that matched nothing and
            ' added no rows.
            AdjustListViewColumnWidth()
        Catch ex As Exception
            ' The error is logged with the method's own name, taken by reflection, and the
            ' 'Procedure' label. The exception is not rethrown, so the caller gets no sign that
            ' the list may be partial.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The period key ("YYYY", "YYYY-MM", "YYYY-MM-DD" or "YYYY-MM-DD-HH") and the failed logon
    ''' entry that the FindIndex predicates below compare against.
    ''' </summary>
    Public strStartTimeString As String = ""
    ''' <summary>
    ''' It must be assigned before this instance's FindObjectIndexBySID is handed to FindIndex,
    ''' because the predicate reads its ObjectGUID.
    ''' </summary>
    Public objClFailedLogOn_Information As ClassFailedLogOnUserInformation

    ''' <summary>
    ''' Matches a year entry whose key text equals strStartTimeString. No date parsing is done, so
    ''' the key taken from the test ID must be in the same text form as the stored one.
    ''' </summary>
    Public Function FindIndexByYear(ByVal objClFailedLogOnByYear As ClassFailedLogOnByYear) As Boolean
        Return objClFailedLogOnByYear.FailedLogOnByYear = strStartTimeString
    End Function

    ''' <summary>
    ''' The year-month version of the same text comparison against strStartTimeString.
    ''' </summary>
    Public Function FindIndexByYearMonth(ByVal objClFailedLogOnByYearMonth As ClassFailedLogOnByYearMonth) As Boolean
        Return objClFailedLogOnByYearMonth.FailedLogOnByYearMonth = strStartTimeString
    End Function

    ''' <summary>
    ''' The year-month-day version of the same text comparison.
    ''' </summary>
    Public Function FindIndexByYearMonthDay(ByVal objClFailedLogOnByYearMonthDay As ClassFailedLogOnByYearMonthDay) As Boolean
        Return objClFailedLogOnByYearMonthDay.FailedLogOnByYearMonthDay = strStartTimeString
    End Function

    ''' <summary>
    ''' The year-month-day-hour version, used for four-part keys.
    ''' </summary>
    Public Function FindIndexByYearMonthDayHour(ByVal objClFailedLogOnByYearMonthDayHour As ClassFailedLogOnByYearMonthDayHour) As Boolean
        Return objClFailedLogOnByYearMonthDayHour.FailedLogOnByYearMonthDayHour = strStartTimeString
    End Function

    ''' <summary>
    ''' The failed logon entry carries the user's ObjectGUID, not a SID, so the user is found by it.
    ''' </summary>
    Public Function FindObjectIndexBySID(ByVal objClUserAttributes As ClassUserAttributes) As Boolean
        ' Returns True for the first user whose ObjectGUID equals the failed logon entry's. Equal
        ' GUID text is the only link between the two records.
        Return objClUserAttributes.ObjectGUID = objClFailedLogOn_Information.ObjectGUID
    End Function

End Class
