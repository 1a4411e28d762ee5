' Tallies a list of collected user attribute records into one test-results object for the user
' accounts part of the executive summary. A single pass over the records raises a total. For each
' attribute test a record meets, it also raises one counter and one list, chosen by the record's
' disable flag. After the pass, each of the 24 tests fetches its stored risk level and description
' through SelectRecords.GetTestRiskLevel and copies them onto the matching fields. Counting
' finishes before any lookup runs, but the lookups read nothing from the counts, so they run the
' same way for any input list.
Imports System.Drawing
Imports SourceGrid

Partial Module UsersExecutiveSummary

#Region "Private Methods for Executive Summary Report"

#Region "================================ User Accounts ========================================="

#Region "Code for Executive Summary Report"
    ''' <summary>
    ''' This builds one results row from the collected user attributes. For each check it keeps a
    ''' count and a list per enabled or disabled state, then attaches the stored risk level and
    ''' description to each check. A Nothing list throws at the For Each. That exception is logged
    ''' below and then passed on to the caller.
    ''' </summary>
    Private Function GetUserAccountsTestResults(lstClUserAttributes As List(Of PublicVariables.ClassUserAttributes)) As PublicVariables.ClassUserAccountsTestResults

        ' The row is created here and then only filled in. Add is called on its lists without
        ' creating them, so this method depends on a new ClassUserAccountsTestResults arriving
        ' with each list already in place and each counter at its starting value.
        Dim row As New PublicVariables.ClassUserAccountsTestResults
        ' This first instance is never read: the first risk lookup replaces it, and each later
        ' lookup replaces the previous result in turn.
        Dim objRiskLevelAndDescription As New PublicVariables.ClassRiskLevelAndDescription

        ' The Try spans both the counting pass and the risk lookups. A failure in either phase
        ' ends the method without a returned row, including a lookup that fails after every record
        ' has been counted.
        Try
            ' An empty list skips the loop entirely. Every counter stays where the row started it,
            ' and the lookups below still run, giving a row with risk text but no counted
            ' accounts.
            For Each ClUserAttributes As PublicVariables.ClassUserAttributes In lstClUserAttributes

                ' The total counts every record, whatever its disable value. Only 0 and 1 reach a
                ' bucket below. For records with disable values 0, 1 and 2, the total is 3 while
                ' UserAccounts_Enabled and UserAccounts_Disabled are 1 each.
                row.UserAccounts += 1
                ' The same two-way choice on UAC_02_ACCOUNTDISABLE is repeated inside every test
                ' below: 0 files the record under the _Enabled counter and list, and 1 under
                ' _Disabled. Counter and list are changed together, so each counter rises by one
                ' exactly when its list gains one record.
                Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                    Case 0
                        row.UserAccounts_Enabled += 1
                        row.lstUserAccounts_Enabled.Add(ClUserAttributes)
                    Case 1
                        row.UserAccounts_Disabled += 1
                        row.lstUserAccounts_Disabled.Add(ClUserAttributes)
                End Select
                ' Locked and unlocked split the records between them through this If and its Else.
                ' A record with a disable value of 0 or 1 lands in exactly one of the two, so the
                ' locked and unlocked enabled counts together rise in step with
                ' UserAccounts_Enabled.
                If ClUserAttributes.ACCOUNTLOCKED Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.LockedUserAccounts_Enabled += 1
                            row.lstLockedUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.LockedUserAccounts_Disabled += 1
                            row.lstLockedUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                Else
                    ' Every record whose ACCOUNTLOCKED test is false arrives here. For example, 10
                    ' enabled records of which 2 are locked add 8 to UnLockedUserAccounts_Enabled.
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.UnLockedUserAccounts_Enabled += 1
                            row.lstUnLockedUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.UnLockedUserAccounts_Disabled += 1
                            row.lstUnLockedUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If

                ' UAC_10_NORMAL_ACCOUNT picks between the abnormal (0) and normal (1) buckets.
                ' Unlike the locked test, there is no fallback, so a value other than 0 or 1
                ' leaves the record in neither, and the normal and abnormal counts can sum to less
                ' than the total.
                Select Case ClUserAttributes.UAC_10_NORMAL_ACCOUNT
                    Case 0
                        Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                            Case 0
                                row.AbNormalUserAccounts_Enabled += 1
                                row.lstAbNormalUserAccounts_Enabled.Add(ClUserAttributes)
                            Case 1
                                row.AbNormalUserAccounts_Disabled += 1
                                row.lstAbNormalUserAccounts_Disabled.Add(ClUserAttributes)
                        End Select
                    Case 1
                        Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                            Case 0
                                row.NormalUserAccounts_Enabled += 1
                                row.lstNormalUserAccounts_Enabled.Add(ClUserAttributes)
                            Case 1
                                row.NormalUserAccounts_Disabled += 1
                                row.lstNormalUserAccounts_Disabled.Add(ClUserAttributes)
                        End Select

                End Select
                ' ADMINCOUNT is matched only against 0 and 1. A 0 gives the not-member buckets and
                ' a 1 the member buckets. Any other value is dropped from both, just as with the
                ' normal-account test.
                Select Case ClUserAttributes.ADMINCOUNT
                    Case 0
                        Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                            Case 0
                                row.NotMemberOfProtectGroupUserAccounts_Enabled += 1
                                row.lstNotMemberOfProtectGroupUserAccounts_Enabled.Add(ClUserAttributes)
                            Case 1
                                row.NotMemberOfProtectGroupUserAccounts_Disabled += 1
                                row.lstNotMemberOfProtectGroupUserAccounts_Disabled.Add(ClUserAttributes)
                        End Select
                    Case 1
                        Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                            Case 0
                                row.MemberOfProtectGroupUserAccounts_Enabled += 1
                                row.lstMemberOfProtectGroupUserAccounts_Enabled.Add(ClUserAttributes)
                            Case 1
                                row.MemberOfProtectGroupUserAccounts_Disabled += 1
                                row.lstMemberOfProtectGroupUserAccounts_Disabled.Add(ClUserAttributes)
                        End Select
                End Select
                ' Trimming before the length test means a SIDHISTORY made only of spaces counts as
                ' empty, so the record is left out. A Nothing value would throw at Trim, which
                ' sends the whole call into the Catch.
                If ClUserAttributes.SIDHISTORY.Trim().Length > 0 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.MovedFromAnotherDomainUserAccounts_Enabled += 1
                            row.lstMovedFromAnotherDomainUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.MovedFromAnotherDomainUserAccounts_Disabled += 1
                            row.lstMovedFromAnotherDomainUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If

                ' Same text rule applied to MAIL: a value of only spaces trims to length 0 and is
                ' not counted, while any visible character counts the record.
                If ClUserAttributes.MAIL.Trim().Length > 0 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.WithEmailAddressUserAccounts_Enabled += 1
                            row.lstWithEmailAddressUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.WithEmailAddressUserAccounts_Disabled += 1
                            row.lstWithEmailAddressUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' THUMBNAILPHOTO, and USERCERTIFICATE below, are tested for True only. A False
                ' value simply skips the test with no opposite bucket, unlike the dial-in pair
                ' further down.
                If ClUserAttributes.THUMBNAILPHOTO = True Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.WithPhotoInADUserAccounts_Enabled += 1
                            row.lstWithPhotoInADUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.WithPhotoInADUserAccounts_Disabled += 1
                            row.lstWithPhotoInADUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' Tests are independent, so one record can sit in many lists at once. An enabled,
                ' unlocked record with normal flag 1, ADMINCOUNT 1, a non-blank MAIL and dial-in
                ' True is added to six _Enabled lists, counting the UserAccounts one.
                If ClUserAttributes.USERCERTIFICATE = True Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.WithPublicKeysUserAccounts_Enabled += 1
                            row.lstWithPublicKeysUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.WithPublicKeysUserAccounts_Disabled += 1
                            row.lstWithPublicKeysUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' WWWHOMEPAGE follows the trim-and-length rule. Only the length matters, and
                ' nothing checks what the text contains.
                If ClUserAttributes.WWWHOMEPAGE.Trim().Length > 0 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.WithHomePageUserAccounts_Enabled += 1
                            row.lstWithHomePageUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.WithHomePageUserAccounts_Disabled += 1
                            row.lstWithHomePageUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' MANAGEDOBJECTS is treated as text here, trimmed and measured. A record counts
                ' whenever that stored text is non-blank.
                If ClUserAttributes.MANAGEDOBJECTS.Trim().Length > 0 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.ManageOtherADObjectsUserAccounts_Enabled += 1
                            row.lstManageOtherADObjectsUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.ManageOtherADObjectsUserAccounts_Disabled += 1
                            row.lstManageOtherADObjectsUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' From here the UAC_ flags are compared with 1 only. A 0 and any other value both
                ' skip the record for that test, and nothing is counted for the opposite case.
                If ClUserAttributes.UAC_12_INTERDOMAIN_TRUST_ACCOUNT = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.DomainToDomainTrustUserAccounts_Enabled += 1
                            row.lstDomainToDomainTrustUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.DomainToDomainTrustUserAccounts_Disabled += 1
                            row.lstDomainToDomainTrustUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' A record can meet this test and the UAC_21_NOT_DELEGATED test below at the same
                ' time. The two are checked independently, and nothing here keeps them exclusive.
                If ClUserAttributes.UAC_20_TRUSTED_FOR_DELEGATION = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.TrustedForKerberosDelegationUserAccounts_Enabled += 1
                            row.lstTrustedForKerberosDelegationUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.TrustedForKerberosDelegationUserAccounts_Disabled += 1
                            row.lstTrustedForKerberosDelegationUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' Counted whenever UAC_21_NOT_DELEGATED is 1, regardless of the delegation flags
                ' tested just before and after it.
                If ClUserAttributes.UAC_21_NOT_DELEGATED = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.CantBeDelegatedUserAccounts_Enabled += 1
                            row.lstCantBeDelegatedUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.CantBeDelegatedUserAccounts_Disabled += 1
                            row.lstCantBeDelegatedUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION is checked separately from UAC_20 above,
                ' so a record with both flags at 1 appears in both delegation lists.
                If ClUserAttributes.UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.TrustedForDelegationByServiceUserAccounts_Enabled += 1
                            row.lstTrustedForDelegationByServiceUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.TrustedForDelegationByServiceUserAccounts_Disabled += 1
                            row.lstTrustedForDelegationByServiceUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' Smart card and pre-authentication tests follow the same compare-with-1 rule. A
                ' record with both flags at 1 is counted by both.
                If ClUserAttributes.UAC_19_SMARTCARD_REQUIRED = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.RequiresSmartCardLogOnUserAccounts_Enabled += 1
                            row.lstRequiresSmartCardLogOnUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.RequiresSmartCardLogOnUserAccounts_Disabled += 1
                            row.lstRequiresSmartCardLogOnUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                If ClUserAttributes.UAC_23_DONT_REQ_PREAUTH = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.KerberosPreAuthenticationDisabledUserAccounts_Enabled += 1
                            row.lstKerberosPreAuthenticationDisabledUserAccounts_Enabled.Add(ClUserAttributes)

                        Case 1
                            row.KerberosPreAuthenticationDisabledUserAccounts_Disabled += 1
                            row.lstKerberosPreAuthenticationDisabledUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' Dial-in is counted both ways by two separate If blocks rather than an Else. For
                ' a Boolean value exactly one of the two runs, so the allowed and not-allowed
                ' counts for a disable state together rise in step with that state's total.
                If ClUserAttributes.MSNPALLOWDIALIN = True Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.AllowedDialInUserAccounts_Enabled += 1
                            row.lstAllowedDialInUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.AllowedDialInUserAccounts_Disabled += 1
                            row.lstAllowedDialInUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' Besides the locked test, this is the only test that files its negative case into
                ' buckets of its own.
                If ClUserAttributes.MSNPALLOWDIALIN = False Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.NotAllowedDialInUserAccounts_Enabled += 1
                            row.lstNotAllowedDialInUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.NotAllowedDialInUserAccounts_Disabled += 1
                            row.lstNotAllowedDialInUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' UAC_06_PASSWD_NOTREQD uses the compare-with-1 rule. A record whose flag is 0
                ' adds nothing here.
                If ClUserAttributes.UAC_06_PASSWD_NOTREQD = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.PasswordNotRequiredUserAccounts_Enabled += 1
                            row.lstPasswordNotRequiredUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.PasswordNotRequiredUserAccounts_Disabled += 1
                            row.lstPasswordNotRequiredUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
                ' The test counts the opposite of the flag: USERCANCHANGEPASSWORD = False puts the
                ' record into the UserCanNotChangePassword buckets, and True puts it nowhere.
                If ClUserAttributes.USERCANCHANGEPASSWORD = False Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.UserCanNotChangePasswordUserAccounts_Enabled += 1
                            row.lstUserCanNotChangePasswordUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.UserCanNotChangePasswordUserAccounts_Disabled += 1
                            row.lstUserCanNotChangePasswordUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If

                ' This is the last test in the pass. A new test added here needs its own counter
                ' and list pair plus a matching GetTestRiskLevel block below, or its risk fields
                ' stay at their starting values.
                If ClUserAttributes.UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = 1 Then
                    Select Case ClUserAttributes.UAC_02_ACCOUNTDISABLE
                        Case 0
                            row.PasswordEncryptedInReversibleFormUserAccounts_Enabled += 1
                            row.lstPasswordEncryptedInReversibleFormUserAccounts_Enabled.Add(ClUserAttributes)
                        Case 1
                            row.PasswordEncryptedInReversibleFormUserAccounts_Disabled += 1
                            row.lstPasswordEncryptedInReversibleFormUserAccounts_Disabled.Add(ClUserAttributes)
                    End Select
                End If
            Next

            ' The total is the only lookup that passes a third argument, "UserAccount"; every
            ' other lookup passes "". Its Enabled level and description fill both the overall
            ' UserAccounts fields and the _Enabled fields, so in the returned row
            ' UserAccounts_Risk equals UserAccounts_Enabled_Risk.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "UserAccounts", "UserAccount")
            row.UserAccounts_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.UserAccounts_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.UserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.UserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.UserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.UserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' Each remaining block repeats one pattern. The second argument is the test name
            ' matching the field prefix on the row. TestRiskLevel_Enabled and
            ' TestRiskDescription_Enabled go to the _Enabled fields, and the _Disabled values go
            ' to the _Disabled fields. None of these tests has an overall risk field.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "LockedUserAccounts", "")
            row.LockedUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.LockedUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.LockedUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.LockedUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' Locked and unlocked get separate lookups even though they split the same records, so
            ' each side of the split carries its own stored risk.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "UnLockedUserAccounts", "")
            row.UnLockedUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.UnLockedUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.UnLockedUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.UnLockedUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "NormalUserAccounts", "")
            row.NormalUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.NormalUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.NormalUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.NormalUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "AbNormalUserAccounts", "")
            row.AbNormalUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.AbNormalUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.AbNormalUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.AbNormalUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' Member and non-member get separate lookups, giving each side of the ADMINCOUNT split
            ' its own risk level and description.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "MemberOfProtectGroupUserAccounts", "")
            row.MemberOfProtectGroupUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.MemberOfProtectGroupUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.MemberOfProtectGroupUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.MemberOfProtectGroupUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "NotMemberOfProtectGroupUserAccounts", "")
            row.NotMemberOfProtectGroupUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.NotMemberOfProtectGroupUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.NotMemberOfProtectGroupUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.NotMemberOfProtectGroupUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "MovedFromAnotherDomainUserAccounts", "")
            row.MovedFromAnotherDomainUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.MovedFromAnotherDomainUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.MovedFromAnotherDomainUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.MovedFromAnotherDomainUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "WithEmailAddressUserAccounts", "")
            row.WithEmailAddressUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.WithEmailAddressUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.WithEmailAddressUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.WithEmailAddressUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "WithPhotoInADUserAccounts", "")
            row.WithPhotoInADUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.WithPhotoInADUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.WithPhotoInADUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.WithPhotoInADUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "WithPublicKeysUserAccounts", "")
            row.WithPublicKeysUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.WithPublicKeysUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.WithPublicKeysUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.WithPublicKeysUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "WithHomePageUserAccounts", "")
            row.WithHomePageUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.WithHomePageUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.WithHomePageUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.WithHomePageUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "ManageOtherADObjectsUserAccounts", "")
            row.ManageOtherADObjectsUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.ManageOtherADObjectsUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.ManageOtherADObjectsUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.ManageOtherADObjectsUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "DomainToDomainTrustUserAccounts", "")
            row.DomainToDomainTrustUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.DomainToDomainTrustUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.DomainToDomainTrustUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.DomainToDomainTrustUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "TrustedForKerberosDelegationUserAccounts", "")
            row.TrustedForKerberosDelegationUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.TrustedForKerberosDelegationUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.TrustedForKerberosDelegationUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.TrustedForKerberosDelegationUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "CantBeDelegatedUserAccounts", "")
            row.CantBeDelegatedUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.CantBeDelegatedUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.CantBeDelegatedUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.CantBeDelegatedUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "TrustedForDelegationByServiceUserAccounts", "")
            row.TrustedForDelegationByServiceUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.TrustedForDelegationByServiceUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.TrustedForDelegationByServiceUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.TrustedForDelegationByServiceUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "RequiresSmartCardLogOnUserAccounts", "")
            row.RequiresSmartCardLogOnUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.RequiresSmartCardLogOnUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.RequiresSmartCardLogOnUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.RequiresSmartCardLogOnUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "KerberosPreAuthenticationDisabledUserAccounts", "")
            row.KerberosPreAuthenticationDisabledUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.KerberosPreAuthenticationDisabledUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.KerberosPreAuthenticationDisabledUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.KerberosPreAuthenticationDisabledUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' The two dial-in lookups mirror the two counting blocks, one for the allowed case and
            ' one for the not-allowed case.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "AllowedDialInUserAccounts", "")
            row.AllowedDialInUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.AllowedDialInUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.AllowedDialInUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.AllowedDialInUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "NotAllowedDialInUserAccounts", "")
            row.NotAllowedDialInUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.NotAllowedDialInUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.NotAllowedDialInUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.NotAllowedDialInUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "PasswordNotRequiredUserAccounts", "")
            row.PasswordNotRequiredUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.PasswordNotRequiredUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.PasswordNotRequiredUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.PasswordNotRequiredUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' This is looked up under UserCanNotChangePasswordUserAccounts, the name of the
            ' inverted test counted above.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "UserCanNotChangePasswordUserAccounts", "")
            row.UserCanNotChangePasswordUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.UserCanNotChangePasswordUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.UserCanNotChangePasswordUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.UserCanNotChangePasswordUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

            ' This is the last lookup. It sits inside the Try like the others, so a failure here
            ' is also logged before leaving the method.
            objRiskLevelAndDescription = SelectRecords.GetTestRiskLevel("USER", "PasswordEncryptedInReversibleFormUserAccounts", "")
            row.PasswordEncryptedInReversibleFormUserAccounts_Enabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Enabled
            row.PasswordEncryptedInReversibleFormUserAccounts_Enabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Enabled
            row.PasswordEncryptedInReversibleFormUserAccounts_Disabled_Risk = objRiskLevelAndDescription.TestRiskLevel_Disabled
            row.PasswordEncryptedInReversibleFormUserAccounts_Disabled_RiskDescription = objRiskLevelAndDescription.TestRiskDescription_Disabled

        Catch ex As Exception
            ' Errors are logged and then passed on to the caller, so a partly filled row is never
            ' returned as if it were complete.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
            ' A plain Throw rethrows the caught exception with its original stack trace, so the
            ' caller sees where the failure began rather than this line.
            Throw
        End Try
        ' The row is returned only when every count and every risk lookup has finished.
        Return row
    End Function

#End Region

#End Region

#End Region

End Module
