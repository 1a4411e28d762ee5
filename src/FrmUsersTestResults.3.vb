' Builds the Users branch of the test-results tree from the loaded user attribute list, and lets
' the user filter that branch afterwards without rebuilding it. ShowUsersTestResults tallies each
' user's flags into separate enabled and disabled counts. It passes each tally to
' InsertNodeInTreeViewTestResults, which styles a node from its dotted test ID, attaches it only
' when it qualifies, and records every node, attached or not, in lstPCTVTestResultNodes. The
' show/hide routines later walk that shared list and use GetShowStatus with the form's button
' status strings to re-attach or detach nodes. The tree must therefore be built before any toggle
' runs.
Imports System.Reflection
Imports FontAwesome.Sharp
Imports Microsoft.Data.Sqlite
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports SourceGrid
Imports SourceGrid.Cells.Editors

Partial Public Class FrmUsersTestResults
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the Users results tree from lstClUserAttributes in one pass. Simple flag tallies go
    ''' under the "User Accounts Status" node. Date, logon and password statistics are delegated to
    ''' the Insert...StatInTV helpers, which hang their own branches off the root. Any exception
    ''' stops the build at that point and is logged, so nodes inserted before it remain.
    ''' </summary>
    Public Sub ShowUsersTestResults()
        Dim intUsersCount As Integer = 0
        Try
            ' Only the visible nodes are cleared here; the detail records in
            ' lstPCTVTestResultNodes are left as they are.
            TvTestResults.Nodes.Clear()
            ' intUsersCount is still 0 at this call, so the root is recorded with a TestResult of
            ' 0. Its "A" status keeps the zero-result filter from ever detaching it.
            Dim tvParentNodeStart As TreeNode = InsertNodeInTreeViewTestResults(Nothing, "01.00.00.00.00", "Users", "A", intUsersCount)
            intUsersCount = lstClUserAttributes.Count
            ' With no users loaded, the tree keeps only the bare "Users" root and none of the
            ' category or statistic nodes are created.
            If intUsersCount > 0 Then
                InsertNodeInTreeViewTestResults(tvParentNodeStart, "01.00.00.01.00", "Number of Accounts", "F", intUsersCount)
            Else
                Exit Sub
            End If

            ' Test number "00" makes this a plain-text category node, and status "A" means it is
            ' always attached. Its risk level "00" also expands the root.
            Dim tvParentNode As TreeNode = InsertNodeInTreeViewTestResults(tvParentNodeStart, "01.01.00.00.00", "User Accounts Status", "A", intUsersCount)
            Dim intUsersEnabled As Integer = 0, intUsersDisabled As Integer = 0
            Dim intUsersEnLocked As Integer = 0, intUsersEnUnLocked As Integer = 0, intUsersDisLocked As Integer = 0, intUsersDisUnLocked As Integer = 0
            Dim intUsersEnabledNormalAccount As Integer = 0, intUsersEnabledNotNormalAccount As Integer = 0, intUsersDisabledNormalAccount As Integer = 0, intUsersDisabledNotNormalAccount As Integer = 0
            Dim intUsersEnabledMovedFromAnotherDomain As Integer = 0, intUsersDisabledMovedFromAnotherDomain As Integer = 0, intUsersEnabledMailbox As Integer = 0, intUsersDisabledMailbox As Integer = 0
            Dim intUsersEnabledWithPhoto As Integer = 0, intUsersDisabledWithPhoto As Integer = 0, intUsersEnabledWithPublicKeys As Integer = 0, intUsersDisabledWithPublicKeys As Integer = 0
            Dim intUsersEnabledWithHomePage As Integer = 0, intUsersDisabledWithHomePage As Integer = 0, intUsersEnabledProtectedGroups As Integer = 0, intUsersDisabledProtectedGroups As Integer = 0
            Dim intUsersEnabledNOTProtectedGroups As Integer = 0, intUsersDisabledNOTProtectedGroups As Integer = 0, intUsersEnabled_Manage_OtherADObj As Integer = 0, intUsersDisabled_Manage_OtherADObj As Integer = 0
            Dim intUsersEnabledTVDomain_to_DomainTrust As Integer = 0, intUsersDisabledTVDomain_to_DomainTrust As Integer = 0, intUsersEnabledTVFrKerbDelegation As Integer = 0, intUsersDisabledTVFrKerbDelegation As Integer = 0
            Dim intUsersEnabledCannotBeDelegated As Integer = 0, intUsersDisabledCannotBeDelegated As Integer = 0, intUsersEnabledTrustedToAuthForDelegation As Integer = 0, intUsersDisabledTrustedToAuthForDelegation As Integer = 0
            Dim intUsersEnabledSmartCardRequired As Integer = 0, intUsersDisabledSmartCardRequired As Integer = 0, intUsersEnabledDontReqPreauth As Integer = 0, intUsersDisabledDontReqPreauth As Integer = 0
            Dim intUsersEnabledAllowedToDialIn As Integer = 0, intUsersDisabledAllowedToDialIn As Integer = 0, intUsersEnabledNotAllwDialInRAS As Integer = 0, intUsersDisabledNotAllwDialInRAS As Integer = 0
            Dim intUsersEnabledPwdNotRequired As Integer = 0, intUsersEnabledPwdCanChange As Integer = 0, intUsersDisabledPwdNotRequired As Integer = 0, intUsersDisabledPwdCanChange As Integer = 0
            Dim intUsersEnabledPwdEncryptedRevers As Integer = 0, intUsersDisabledPwdEncryptedRevers As Integer = 0
            ' Each user adds to exactly one of the enabled or disabled groups, so intUsersEnabled
            ' + intUsersDisabled always equals the list count. The same applies to each
            ' locked/unlocked, normal/not-normal, protected/not-protected and dial-in pair within
            ' a group.
            For Each ClUserAttributes In lstClUserAttributes
                ' A UAC_02_ACCOUNTDISABLE value of 0 puts the user in the enabled group. Any other
                ' value, not only 1, puts the user in the disabled group.
                If ClUserAttributes.UAC_02_ACCOUNTDISABLE = 0 Then
                    intUsersEnabled = intUsersEnabled + 1
                    If ClUserAttributes.ACCOUNTLOCKED = True Then
                        intUsersEnLocked = intUsersEnLocked + 1
                    Else
                        intUsersEnUnLocked = intUsersEnUnLocked + 1
                    End If
                    If ClUserAttributes.UAC_10_NORMAL_ACCOUNT = 1 Then
                        intUsersEnabledNormalAccount = intUsersEnabledNormalAccount + 1
                    Else
                        intUsersEnabledNotNormalAccount = intUsersEnabledNotNormalAccount + 1
                    End If
                    ' A string attribute counts as present when it has any non-blank character. A
                    ' Nothing value would raise an exception here, and the outer Catch would log
                    ' it and end the build.
                    If ClUserAttributes.SIDHISTORY.Trim.Length > 0 Then
                        intUsersEnabledMovedFromAnotherDomain = intUsersEnabledMovedFromAnotherDomain + 1
                    End If
                    If ClUserAttributes.MAIL.Trim.Length > 0 Then
                        intUsersEnabledMailbox = intUsersEnabledMailbox + 1
                    End If
                    If ClUserAttributes.THUMBNAILPHOTO = True Then
                        intUsersEnabledWithPhoto = intUsersEnabledWithPhoto + 1
                    End If
                    If ClUserAttributes.USERCERTIFICATE = True Then
                        intUsersEnabledWithPublicKeys = intUsersEnabledWithPublicKeys + 1
                    End If
                    If ClUserAttributes.WWWHOMEPAGE.Trim.Length > 0 Then
                        intUsersEnabledWithHomePage = intUsersEnabledWithHomePage + 1
                    End If
                    ' Only an ADMINCOUNT of exactly 1 counts as protected. Every other value,
                    ' including 0 and negatives, lands in the NOT-protected tally.
                    If ClUserAttributes.ADMINCOUNT = 1 Then
                        intUsersEnabledProtectedGroups = intUsersEnabledProtectedGroups + 1
                    Else
                        intUsersEnabledNOTProtectedGroups = intUsersEnabledNOTProtectedGroups + 1
                    End If
                    If ClUserAttributes.MANAGEDOBJECTS.Trim.Length > 0 Then
                        intUsersEnabled_Manage_OtherADObj = intUsersEnabled_Manage_OtherADObj + 1
                    End If
                    If ClUserAttributes.UAC_12_INTERDOMAIN_TRUST_ACCOUNT = 1 Then
                        intUsersEnabledTVDomain_to_DomainTrust = intUsersEnabledTVDomain_to_DomainTrust + 1
                    End If
                    If ClUserAttributes.UAC_20_TRUSTED_FOR_DELEGATION = 1 Then
                        intUsersEnabledTVFrKerbDelegation = intUsersEnabledTVFrKerbDelegation + 1
                    End If
                    If ClUserAttributes.UAC_21_NOT_DELEGATED = 1 Then
                        intUsersEnabledCannotBeDelegated = intUsersEnabledCannotBeDelegated + 1
                    End If
                    If ClUserAttributes.UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = 1 Then
                        intUsersEnabledTrustedToAuthForDelegation = intUsersEnabledTrustedToAuthForDelegation + 1
                    End If
                    If ClUserAttributes.UAC_19_SMARTCARD_REQUIRED = 1 Then
                        intUsersEnabledSmartCardRequired = intUsersEnabledSmartCardRequired + 1
                    End If
                    If ClUserAttributes.UAC_23_DONT_REQ_PREAUTH = 1 Then
                        intUsersEnabledDontReqPreauth = intUsersEnabledDontReqPreauth + 1
                    End If
                    If ClUserAttributes.MSNPALLOWDIALIN = True Then
                        intUsersEnabledAllowedToDialIn = intUsersEnabledAllowedToDialIn + 1
                    Else
                        intUsersEnabledNotAllwDialInRAS = intUsersEnabledNotAllwDialInRAS + 1
                    End If
                    If ClUserAttributes.UAC_06_PASSWD_NOTREQD = 1 Then
                        intUsersEnabledPwdNotRequired = intUsersEnabledPwdNotRequired + 1
                    End If
                    ' A USERCANCHANGEPASSWORD value of 0 is what feeds the "User Cannot Change
                    ' Password" node below.
                    If ClUserAttributes.USERCANCHANGEPASSWORD = 0 Then
                        intUsersEnabledPwdCanChange = intUsersEnabledPwdCanChange + 1
                    End If
                    If ClUserAttributes.UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = 1 Then
                        intUsersEnabledPwdEncryptedRevers = intUsersEnabledPwdEncryptedRevers + 1
                    End If
                Else
                    intUsersDisabled = intUsersDisabled + 1
                    If ClUserAttributes.ACCOUNTLOCKED = True Then
                        intUsersDisLocked = intUsersDisLocked + 1
                    Else
                        intUsersDisUnLocked = intUsersDisUnLocked + 1
                    End If
                    If ClUserAttributes.UAC_10_NORMAL_ACCOUNT = 1 Then
                        intUsersDisabledNormalAccount = intUsersDisabledNormalAccount + 1
                    Else
                        intUsersDisabledNotNormalAccount = intUsersDisabledNotNormalAccount + 1
                    End If
                    If ClUserAttributes.SIDHISTORY.Trim.Length > 0 Then
                        intUsersDisabledMovedFromAnotherDomain = intUsersDisabledMovedFromAnotherDomain + 1
                    End If
                    If ClUserAttributes.MAIL.Trim.Length > 0 Then
                        intUsersDisabledMailbox = intUsersDisabledMailbox + 1
                    End If
                    If ClUserAttributes.THUMBNAILPHOTO = True Then
                        intUsersDisabledWithPhoto = intUsersDisabledWithPhoto + 1
                    End If
                    If ClUserAttributes.USERCERTIFICATE = True Then
                        intUsersDisabledWithPublicKeys = intUsersDisabledWithPublicKeys + 1
                    End If
                    If ClUserAttributes.WWWHOMEPAGE.Trim.Length > 0 Then
                        intUsersDisabledWithHomePage = intUsersDisabledWithHomePage + 1
                    End If
                    If ClUserAttributes.ADMINCOUNT = 1 Then
                        intUsersDisabledProtectedGroups = intUsersDisabledProtectedGroups + 1
                    Else
                        intUsersDisabledNOTProtectedGroups = intUsersDisabledNOTProtectedGroups + 1
                    End If
                    If ClUserAttributes.MANAGEDOBJECTS.Trim.Length > 0 Then
                        intUsersDisabled_Manage_OtherADObj = intUsersDisabled_Manage_OtherADObj + 1
                    End If
                    If ClUserAttributes.UAC_12_INTERDOMAIN_TRUST_ACCOUNT = 1 Then
                        intUsersDisabledTVDomain_to_DomainTrust = intUsersDisabledTVDomain_to_DomainTrust + 1
                    End If
                    If ClUserAttributes.UAC_20_TRUSTED_FOR_DELEGATION = 1 Then
                        intUsersDisabledTVFrKerbDelegation = intUsersDisabledTVFrKerbDelegation + 1
                    End If
                    If ClUserAttributes.UAC_21_NOT_DELEGATED = 1 Then
                        intUsersDisabledCannotBeDelegated = intUsersDisabledCannotBeDelegated + 1
                    End If
                    If ClUserAttributes.UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION = 1 Then
                        intUsersDisabledTrustedToAuthForDelegation = intUsersDisabledTrustedToAuthForDelegation + 1
                    End If
                    If ClUserAttributes.UAC_19_SMARTCARD_REQUIRED = 1 Then
                        intUsersDisabledSmartCardRequired = intUsersDisabledSmartCardRequired + 1
                    End If
                    If ClUserAttributes.UAC_23_DONT_REQ_PREAUTH = 1 Then
                        intUsersDisabledDontReqPreauth = intUsersDisabledDontReqPreauth + 1
                    End If
                    If ClUserAttributes.MSNPALLOWDIALIN = True Then
                        intUsersDisabledAllowedToDialIn = intUsersDisabledAllowedToDialIn + 1
                    Else
                        intUsersDisabledNotAllwDialInRAS = intUsersDisabledNotAllwDialInRAS + 1
                    End If
                    If ClUserAttributes.UAC_06_PASSWD_NOTREQD = 1 Then
                        intUsersDisabledPwdNotRequired = intUsersDisabledPwdNotRequired + 1
                    End If
                    If ClUserAttributes.USERCANCHANGEPASSWORD = 0 Then
                        intUsersDisabledPwdCanChange = intUsersDisabledPwdCanChange + 1
                    End If
                    If ClUserAttributes.UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED = 1 Then
                        intUsersDisabledPwdEncryptedRevers = intUsersDisabledPwdEncryptedRevers + 1
                    End If

                End If
            Next
            ' Status "E" attaches the Enabled node whenever its count is above zero. Status "D"
            ' never attaches the Disabled node at build time; it is recorded hidden and appears
            ' only through the disabled-objects toggle.
            InsertNodeInTreeViewTestResults(tvParentNode, "01.01.01.01.01", "Enabled", "E", intUsersEnabled)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.01.01.02.01", "Disabled", "D", intUsersDisabled)

            ' The last ID segment, the node's risk level, grows with the locked count: 0 gives
            ' "01", 1–4 gives "02", 5–9 gives "03", 10–19 gives "04", and 20 or more gives "05".
            ' For example, 7 enabled locked users produce "01.02.01.01.03" and image index 3. A
            ' count of 0 is still recorded, but stays detached because its result is zero.
            If intUsersEnLocked < 1 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.01.01", "Locked", "E", intUsersEnLocked)
            ElseIf intUsersEnLocked < 5 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.01.02", "Locked", "E", intUsersEnLocked)
            ElseIf intUsersEnLocked < 10 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.01.03", "Locked", "E", intUsersEnLocked)
            ElseIf intUsersEnLocked < 20 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.01.04", "Locked", "E", intUsersEnLocked)
            ElseIf intUsersEnLocked >= 20 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.01.05", "Locked", "E", intUsersEnLocked)
            End If
            ' The disabled locked count uses the same thresholds. The "D" status keeps the node
            ' detached whatever risk level it gets.
            If intUsersDisLocked < 1 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.02.01", "Locked", "D", intUsersDisLocked)
            ElseIf intUsersDisLocked < 5 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.02.02", "Locked", "D", intUsersDisLocked)
            ElseIf intUsersDisLocked < 10 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.02.03", "Locked", "D", intUsersDisLocked)
            ElseIf intUsersDisLocked < 20 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.02.04", "Locked", "D", intUsersDisLocked)
            ElseIf intUsersDisLocked >= 20 Then
                InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.02.05", "Locked", "D", intUsersDisLocked)
            End If

            ' Unlocked counts always use risk level "01", so the level-1 toggle can detach them.
            InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.03.01", "UnLocked", "E", intUsersEnUnLocked)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.02.01.04.01", "UnLocked", "D", intUsersDisUnLocked)

            ' All of these flag nodes hang under tvParentNode, so each attached one with a
            ' non-"00" risk level collapses "User Accounts Status" again. The final expanded state
            ' depends on the last node actually attached.
            InsertNodeInTreeViewTestResults(tvParentNode, "01.03.02.01.01", "Normal", "E", intUsersEnabledNormalAccount)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.03.02.02.01", "Normal", "D", intUsersDisabledNormalAccount)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.03.02.03.02", "Not Normal", "E", intUsersEnabledNotNormalAccount)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.03.02.04.02", "Not Normal", "D", intUsersDisabledNotNormalAccount)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.05.02.01.02", "Moved from another domain", "E", intUsersEnabledMovedFromAnotherDomain)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.05.02.02.02", "Moved from another domain", "D", intUsersDisabledMovedFromAnotherDomain)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.06.01.01.01", "With Mailbox", "E", intUsersEnabledMailbox)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.06.01.02.01", "With Mailbox", "D", intUsersDisabledMailbox)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.07.01.01.01", "With Photo in AD", "E", intUsersEnabledWithPhoto)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.07.01.02.01", "With Photo in AD", "D", intUsersDisabledWithPhoto)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.08.01.01.01", "With Public Keys", "E", intUsersEnabledWithPublicKeys)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.08.01.02.01", "With Public Keys", "D", intUsersDisabledWithPublicKeys)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.09.01.01.01", "With Home Page", "E", intUsersEnabledWithHomePage)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.09.01.02.01", "With Home Page", "D", intUsersDisabledWithHomePage)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.04.03.01.03", "Members of Protected Groups", "E", intUsersEnabledProtectedGroups)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.04.03.02.03", "Members of Protected Groups", "D", intUsersDisabledProtectedGroups)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.04.03.03.01", "NOT Members of Protected Groups", "E", intUsersEnabledNOTProtectedGroups)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.04.03.04.01", "NOT Members of Protected Groups", "D", intUsersDisabledNOTProtectedGroups)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.10.01.01.03", "Manage Other AD Objects", "E", intUsersEnabled_Manage_OtherADObj)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.10.01.02.02", "Manage Other AD Objects", "D", intUsersDisabled_Manage_OtherADObj)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.11.04.01.04", "Domain-to-Domain Trust", "E", intUsersEnabledTVDomain_to_DomainTrust)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.11.04.02.04", "Domain-to-Domain Trust", "D", intUsersDisabledTVDomain_to_DomainTrust)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.12.03.01.03", "Trusted For Kerberos Delegation", "E", intUsersEnabledTVFrKerbDelegation)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.12.03.02.03", "Trusted For Kerberos Delegation", "D", intUsersDisabledTVFrKerbDelegation)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.13.02.01.02", "Cannot Be Delegated", "E", intUsersEnabledCannotBeDelegated)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.13.02.02.02", "Cannot Be Delegated", "D", intUsersDisabledCannotBeDelegated)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.14.03.01.03", "Trusted For Delegation By A Service", "E", intUsersEnabledTrustedToAuthForDelegation)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.14.03.02.03", "Trusted For Delegation By A Service", "D", intUsersDisabledTrustedToAuthForDelegation)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.15.01.01.01", "Requires SmartCard To LogOn", "E", intUsersEnabledSmartCardRequired)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.15.01.02.01", "Requires SmartCard To LogOn", "D", intUsersDisabledSmartCardRequired)

            InsertNodeInTreeViewTestResults(tvParentNode, "01.16.04.01.04", "Kerberos Pre-Authentication Disabled", "E", intUsersEnabledDontReqPreauth)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.16.04.02.04", "Kerberos Pre-Authentication Disabled", "D", intUsersDisabledDontReqPreauth)

            ' These helpers receive only a three-segment ID prefix and attach under the root
            ' rather than under "User Accounts Status". They are interleaved with the flag nodes,
            ' so nodes are added out of ID order.
            InsertSamAccountTypeStatInTV(tvParentNodeStart, "01.17.01.")
            InsertAccountExpiresStatInTV(tvParentNodeStart, "01.18.03.")
            InsertLastLogonStatInTV(tvParentNodeStart, "01.19.02.")

            InsertLogOnHoursStatInTV(tvParentNodeStart, "01.20.02.")

            InsertNodeInTreeViewTestResults(tvParentNode, "01.21.02.01.04", "Allowed to Dial In With RAS", "E", intUsersEnabledAllowedToDialIn)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.21.02.02.04", "Allowed to Dial In With RAS", "D", intUsersDisabledAllowedToDialIn)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.21.02.03.02", "Not Allowed to Dial In With RAS", "E", intUsersEnabledNotAllwDialInRAS)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.21.02.04.02", "Not Allowed to Dial In With RAS", "D", intUsersDisabledNotAllwDialInRAS)

            InsertPwdExpirationDateStatInTV(tvParentNodeStart, "01.22.03.")
            InsertPwdLastSetStatInTV(tvParentNodeStart, "01.23.03.")

            ' This helper is the only one here given two prefixes.
            InsertBadPasswordStatIntv(tvParentNodeStart, "01.24.04.", "01.25.05.")

            InsertNodeInTreeViewTestResults(tvParentNode, "01.26.05.01.05", "Password Not Required", "E", intUsersEnabledPwdNotRequired)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.26.05.02.05", "Password Not Required", "D", intUsersDisabledPwdNotRequired)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.27.04.01.04", "User Cannot Change Password", "E", intUsersEnabledPwdCanChange)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.27.04.02.04", "User Cannot Change Password", "D", intUsersDisabledPwdCanChange)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.28.05.01.05", "Password Encrypted in Reversible Form", "E", intUsersEnabledPwdEncryptedRevers)
            InsertNodeInTreeViewTestResults(tvParentNode, "01.28.05.02.05", "Password Encrypted in Reversible Form", "D", intUsersDisabledPwdEncryptedRevers)

            InsertUnfilledUserAttributesStatIntv(tvParentNodeStart, "01.29.")
            InsertUsersWhenCreatedStatInTV(tvParentNodeStart, "01.30.02.")
            InsertUsersWhenChangedStatInTV(tvParentNodeStart, "01.31.02.")

        Catch ex As Exception
            ' The method name and the "Procedure" kind identify where the build failed in the
            ' error log.
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates one result node, decides its text, icon, font and visibility from the five two-digit
    ''' segments of strTestID, and records it in lstPCTVTestResultNodes. The returned node is used
    ''' as a parent for later inserts even when it was not attached. If an exception occurs, the
    ''' partly filled node is still returned but no record is added.
    ''' </summary>
    Public Function InsertNodeInTreeViewTestResults(tvParentNode As TreeNode, strTestID As String, strNodeText As String, strObjectStatus As String, intTestResul As Integer) As TreeNode
        Dim tvNode As New TreeNode
        Try
            ' An ID with fewer than five dot-separated segments makes one of these indexes throw.
            ' The Catch then logs it, nothing is recorded, and a blank node is returned.
            Dim strTestIDArray As String() = strTestID.Split(".")
            Dim strClasseNumber As String = strTestIDArray(0)
            Dim strAttributeNumber As String = strTestIDArray(1)
            Dim strAttributeRiskLevel As String = strTestIDArray(2)
            Dim strTestNumber As String = strTestIDArray(3)
            Dim strTestRiskLevel As String = strTestIDArray(4)
            Dim blVisible As Boolean

            ' With no parent, the node becomes a top-level root. It always gets icon 0 and is
            ' marked visible; its risk segment, status and count are ignored.
            If IsNothing(tvParentNode) = True Then
                tvNode.Name = strTestID
                tvNode.Text = strNodeText
                tvNode.SelectedImageIndex = 0
                tvNode.ImageIndex = 0
                TvTestResults.Nodes.Add(tvNode)
                blVisible = True
            Else
                ' Test number "00" marks a category heading, which is shown without a count. For
                ' example, "01.01.00.00.00" shows just "User Accounts Status".
                If strTestNumber = "00" Then
                    tvNode.Name = strTestID
                    tvNode.Text = strNodeText
                    tvNode.SelectedImageIndex = 0
                    tvNode.ImageIndex = 0
                Else
                    ' "A" and "F" nodes show the count after the text, as in "Number of Accounts
                    ' [42]". Other statuses are also prefixed with their status letter, as in "[E]
                    ' Locked [7]".
                    If strObjectStatus = "A" Or strObjectStatus = "F" Then
                        tvNode.Name = strTestID
                        tvNode.Text = strNodeText & " [" & intTestResul.ToString & "]"
                        tvNode.SelectedImageIndex = 0
                        tvNode.ImageIndex = 0
                    Else
                        With tvNode
                            .Name = strTestID
                            .Text = "[" & strObjectStatus & "] " & strNodeText & " [" & intTestResul.ToString & "]"
                            .SelectedImageIndex = 0
                            .ImageIndex = 0
                        End With
                    End If
                End If
                ' The final segment picks both icons: "00" through "05" map to image indexes 0
                ' through 5. Any other value leaves icon 0 from above.
                Select Case strTestRiskLevel
                    Case "00"
                        tvNode.ImageIndex = 0
                        tvNode.SelectedImageIndex = 0
                    Case "01"
                        tvNode.ImageIndex = 1
                        tvNode.SelectedImageIndex = 1
                    Case "02"
                        tvNode.ImageIndex = 2
                        tvNode.SelectedImageIndex = 2
                    Case "03"
                        tvNode.ImageIndex = 3
                        tvNode.SelectedImageIndex = 3
                    Case "04"
                        tvNode.ImageIndex = 4
                        tvNode.SelectedImageIndex = 4
                    Case "05"
                        tvNode.ImageIndex = 5
                        tvNode.SelectedImageIndex = 5
                End Select

                ' Only enabled-status nodes get an explicit regular-style font built from the
                ' tree's font. Other nodes inherit the tree's font.
                If strObjectStatus = "E" Then
                    tvNode.NodeFont = New Font(TvTestResults.Font, FontStyle.Regular)
                End If
                ' A node is attached only if it has a non-zero result and is not disabled-status,
                ' or if it is an "A" node. For example, "D" with 12 stays hidden, "E" with 0 stays
                ' hidden, and "A" with 0 is attached.
                If (intTestResul > 0 And strObjectStatus <> "D") Or strObjectStatus = "A" Then

                    tvParentNode.Nodes.Add(tvNode)
                    ' Attaching a risk-"00" child makes sure the parent is open, while any riskier
                    ' child closes it. This leaves risk findings collapsed under their heading.
                    If strTestRiskLevel = "00" Then
                        If tvParentNode.IsExpanded <> True Then tvParentNode.Expand()
                    Else
                        If tvParentNode.IsExpanded = True Then tvParentNode.Collapse()
                    End If
                    blVisible = True
                Else
                    blVisible = False
                End If
            End If

            ' Every node is recorded, attached or not, with its parent and parsed ID parts. The
            ' show/hide routines rely on this record to re-attach a detached node to its original
            ' parent later.
            Dim tvNodeDetail As New PublicVariables.PCTVTestResultNodes
            tvNodeDetail.tvParentNode = tvParentNode
            tvNodeDetail.tvNode = tvNode
            tvNodeDetail.ObjectStatus = strObjectStatus
            tvNodeDetail.ClasseNumber = strClasseNumber
            tvNodeDetail.AttributeNumber = strAttributeNumber
            tvNodeDetail.AttributeRiskLevel = strAttributeRiskLevel
            tvNodeDetail.TestNumber = strTestNumber
            tvNodeDetail.TestRiskLevel = strTestRiskLevel
            tvNodeDetail.TestResult = intTestResul
            tvNodeDetail.IsVisible = blVisible
            lstPCTVTestResultNodes.Add(tvNodeDetail)
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try
        ' The node is returned even when it stays detached, so callers can still hang children
        ' from it.
        Return tvNode
    End Function

    ''' <summary>
    ''' Decides whether a detached node may be re-shown when a filter button switches to "Show". The
    ''' node's risk-level button must be "Show" first, then the other filters are checked. Each
    ''' button case checks the filters other than the one that triggered it, because the caller only
    ''' runs this path when its own filter is already "Show".
    ''' </summary>
    Public Function GetShowStatus(strObjectStatus As String, strTestRiskLevel As String, intTestResult As Integer, strButtonPressed As String) As Boolean
        Dim blShowStatus As Boolean = False
        ' Risk level "00", or any value outside "01"–"05", leaves the result False, so such nodes
        ' are never re-attached by the toggle routines.
        Select Case strTestRiskLevel
            Case "00"
            Case "01"
                If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then
                    blShowStatus = True
                End If
            Case "02"
                If strBtnShowHideTVNodesLevel2RiskStatus = "Show" Then
                    blShowStatus = True
                End If
            Case "03"
                If strBtnShowHideTVNodesLevel3RiskStatus = "Show" Then
                    blShowStatus = True
                End If
            Case "04"
                If strBtnShowHideTVNodesLevel4RiskStatus = "Show" Then
                    blShowStatus = True
                End If
            Case "05"
                If strBtnShowHideTVNodesLevel5RiskStatus = "Show" Then
                    blShowStatus = True
                End If
        End Select
        If blShowStatus = True Then

            ' The strButtonPressed value says which toggle is calling, and so which remaining
            ' filters still need checking.
            Select Case strButtonPressed
                ' Called from the disabled toggle, so only the zero-result filter is left to
                ' check. A zero-result node stays hidden unless that filter is "Show"; a non-zero
                ' node passes.
                Case "TestDisabled"
                    If intTestResult = 0 Then
                        If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                            blShowStatus = True
                        Else
                            blShowStatus = False
                        End If
                    Else
                        blShowStatus = True
                    End If

                ' Called from the zero-result toggle, so only the disabled filter is left to
                ' check. A "D" node passes only if disabled objects are being shown.
                Case "TestZero"
                    If strObjectStatus = "D" Then
                        If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                            blShowStatus = True
                        Else
                            blShowStatus = False
                        End If
                    Else
                        blShowStatus = True
                    End If

                ' Any other button, such as "RiskLevel1", must satisfy both filters. For example,
                ' a "D" node with result 0 needs the zero-result and disabled buttons both on
                ' "Show".
                Case Else
                    If intTestResult = 0 And strObjectStatus = "D" Then
                        If strBtnShowHideTVNodesTestZeroStatus = "Show" And strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                            blShowStatus = True
                        Else
                            blShowStatus = False
                        End If
                    ElseIf intTestResult = 0 Or strObjectStatus = "D" Then
                        If intTestResult = 0 Then
                            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                                blShowStatus = True
                            Else
                                blShowStatus = False
                            End If
                        End If
                        If strObjectStatus = "D" Then
                            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                                blShowStatus = True
                            Else
                                blShowStatus = False
                            End If
                        End If
                    Else
                        blShowStatus = True
                    End If

            End Select
        End If
        ' False means the caller leaves the node detached.
        Return blShowStatus
    End Function

    ''' <summary>
    ''' Applies the disabled-objects button state. "Show" re-attaches hidden "D" nodes that pass the
    ''' other active filters; any other state detaches every "D" node. In both cases it finishes
    ''' with ShowHideEmptyParentNodes.
    ''' </summary>
    Public Sub ShowHideTVDisabledObjects()
        Try
            If strBtnShowHideTVDisabledObjectsStatus = "Show" Then
                For Each tvNodeDetail In lstPCTVTestResultNodes
                    If GetShowStatus(tvNodeDetail.ObjectStatus, tvNodeDetail.TestRiskLevel, tvNodeDetail.TestResult, "TestDisabled") = True Then
                        ' The IsVisible check prevents adding a node that is already attached to
                        ' its parent a second time.
                        If tvNodeDetail.IsVisible = False And tvNodeDetail.ObjectStatus = "D" Then
                            tvNodeDetail.tvParentNode.Nodes.Add(tvNodeDetail.tvNode)
                            tvNodeDetail.IsVisible = True
                        End If
                    End If
                Next
                ' Re-attached nodes are appended at the end of their parent's collection, so the
                ' tree is re-sorted with a SortNodesByName instance afterwards.
                TvTestResults.TreeViewNodeSorter = New PublicVariables.SortNodesByName
                TvTestResults.Sort()

            Else
                ' Hiding ignores the other filters. Every disabled-status record is detached and
                ' marked hidden, even ones already hidden.
                For Each tvNodeDetail In lstPCTVTestResultNodes
                    If tvNodeDetail.ObjectStatus = "D" Then
                        tvNodeDetail.tvNode.Remove()
                        tvNodeDetail.IsVisible = False
                    End If
                Next

            End If
            ' Runs after either branch, because attaching or detaching children changes which
            ' parent nodes have visible content.
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the zero-result button state in the same way as the disabled toggle. "Show"
    ''' re-attaches hidden zero-count nodes that pass GetShowStatus; any other state detaches them.
    ''' It then re-sorts and calls ShowHideEmptyParentNodes.
    ''' </summary>
    Public Sub ShowHideTVNodesTestZeroResults()
        Try
            If strBtnShowHideTVNodesTestZeroStatus = "Show" Then
                For Each tvNodeDetail In lstPCTVTestResultNodes
                    If GetShowStatus(tvNodeDetail.ObjectStatus, tvNodeDetail.TestRiskLevel, tvNodeDetail.TestResult, "TestZero") = True Then
                        ' "A" nodes are excluded because headings such as the "Users" root are
                        ' recorded with a result of 0 and must never be detached.
                        If tvNodeDetail.IsVisible = False And tvNodeDetail.TestResult = 0 And tvNodeDetail.ObjectStatus <> "A" Then
                            tvNodeDetail.tvParentNode.Nodes.Add(tvNodeDetail.tvNode)
                            tvNodeDetail.IsVisible = True
                        End If
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New PublicVariables.SortNodesByName
                TvTestResults.Sort()
            Else
                For Each tvNodeDetail In lstPCTVTestResultNodes
                    ' The same "A" exclusion applies when hiding, so category headings survive
                    ' this filter.
                    If tvNodeDetail.TestResult = 0 And tvNodeDetail.ObjectStatus <> "A" Then
                        tvNodeDetail.tvNode.Remove()
                        tvNodeDetail.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the level-1 risk button state. It re-attaches or detaches nodes whose last ID
    ''' segment is "01", such as the Enabled and UnLocked nodes, using the same pattern and "A"
    ''' exclusion as the other toggles.
    ''' </summary>
    Public Sub ShowHideTVNodesLevel1RiskResults()
        Try
            If strBtnShowHideTVNodesLevel1RiskStatus = "Show" Then

                For Each tvNodeDetail In lstPCTVTestResultNodes
                    ' "RiskLevel1" reaches the Case Else branch of GetShowStatus, so both the
                    ' zero-result and disabled filters must also allow the node.
                    If GetShowStatus(tvNodeDetail.ObjectStatus, tvNodeDetail.TestRiskLevel, tvNodeDetail.TestResult, "RiskLevel1") = True Then
                        If tvNodeDetail.IsVisible = False And tvNodeDetail.TestRiskLevel = "01" And tvNodeDetail.ObjectStatus <> "A" Then
                            tvNodeDetail.tvParentNode.Nodes.Add(tvNodeDetail.tvNode)
                            tvNodeDetail.IsVisible = True
                        End If
                    End If
                Next
                TvTestResults.TreeViewNodeSorter = New PublicVariables.SortNodesByName
                TvTestResults.Sort()
            Else
                For Each tvNodeDetail In lstPCTVTestResultNodes
                    ' Hiding detaches every non-"A" level-1 node regardless of the other filters.
                    If tvNodeDetail.TestRiskLevel = "01" And tvNodeDetail.ObjectStatus <> "A" Then
                        tvNodeDetail.tvNode.Remove()
                        tvNodeDetail.IsVisible = False
                    End If
                Next
            End If
            ShowHideEmptyParentNodes()
        Catch ex As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
