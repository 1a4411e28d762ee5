Imports System.DirectoryServices
Imports System.Threading

Partial Public Class frmUserInformation
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One row of the attribute lists: the stored (inventory) value beside the live (AD) value.
    ''' </summary>
    Public Class ClassUserAttribute
        ''' <summary>
        ''' The key GetUserAttribute matches on, exactly and case-sensitively.
        ''' </summary>
        Public Attribute As String = ""
        Public AttributeDescription As String = ""
        ''' <summary>
        ''' GetUserAttribute replaces this with GetAttributePresentationOrder. The high default only
        ''' matters for an entry built another way, which would then sort after the ordered ones.
        ''' </summary>
        Public PresentationOrder As Integer = 100000
        ''' <summary>
        ''' Both values start as "" so the merge methods can test Length without a Nothing check. An
        ''' empty value means the attribute was not read from that source.
        ''' </summary>
        Public InventoryValue As String = ""
        Public ADValue As String = ""
    End Class

    ''' <summary>
    ''' One row of the group list: where the membership was found, and whether it is the primary group.
    ''' </summary>
    Public Class ClassGroupsThatUserBelongs
        Public GroupName As String = ""
        ''' <summary>
        ''' InInventory and InAD are set independently by AddGroupToList. A row with only one of
        ''' them True shows a membership found in just one source.
        ''' </summary>
        Public InInventory As Boolean = False
        Public InAD As Boolean = False
        Public PrimaryGroup As Boolean = False
        ''' <summary>
        ''' Set once, when AddGroupToList creates the row, from lstDomainGroupsAttributes. It stays
        ''' "" when the inventory has no group of that name.
        ''' </summary>
        Public GroupType As String = ""
    End Class

    Public Class ClassAttributeCharacteristics
        Public Attribute As String = ""
        Public AttributeDescription As String = ""
        Public PresentationOrder As Integer = 0
    End Class

#Region "Inventory data"

    ''' <summary>
    ''' Reads the groups of the selected inventory, so each group the user belongs to shows its type.
    ''' </summary>
    Private Sub GetGroupInformationFromInventory()
        Try
            ' AddGroupToList reads group types from lstDomainGroupsAttributes only when it creates
            ' a row. This list must therefore be filled before memberships are added.
            lstDomainGroupsAttributes = SelectRecords.GetGroupProperties(False)
            ' Set only after the read succeeds; after an exception it keeps its previous value.
            boolGroupInformtionFromInventoryRead = True
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

#End Region

#Region "Attribute and group lists"

    ''' <summary>
    ''' Returns the entry of the attribute, adding it (with its description and order) when missing.
    ''' The caller holds the lock of the list.
    ''' </summary>
    Private Function GetUserAttribute(lstAttributes As List(Of ClassUserAttribute), strAttribute As String) As ClassUserAttribute
        ' Find is an exact, case-sensitive linear search. "lockoutTime" and "LockoutTime" would
        ' become two rows.
        Dim clAttribute As ClassUserAttribute = lstAttributes.Find(Function(clItem) clItem.Attribute = strAttribute)
        If clAttribute Is Nothing Then
            clAttribute = New ClassUserAttribute With {.Attribute = strAttribute,
                                                       .AttributeDescription = GetAttributeDescription(strAttribute),
                                                       .PresentationOrder = GetAttributePresentationOrder(strAttribute)}
            ' Every setter below goes through here, so a row appears the first time either its
            ' inventory or its AD value is set.
            lstAttributes.Add(clAttribute)
        End If
        Return clAttribute
    End Function

    ''' <summary>
    ''' Sets the inventory value (boolInventoryValue True) or the AD value of an attribute. The lists
    ''' are filled by the UI thread and by the AD reader threads at once, so each change is locked.
    ''' </summary>
    Private Sub SetGenericStringAttribute(lstAttributes As List(Of ClassUserAttribute), strAttribute As String, strValue As String, boolInventoryValue As Boolean)
        Try
            ' The list object itself is the lock. PutAttributesInListView locks it too, so a
            ' reader thread cannot change a row while the list view is being filled.
            SyncLock lstAttributes
                Dim clAttribute As ClassUserAttribute = GetUserAttribute(lstAttributes, strAttribute)
                If boolInventoryValue Then
                    ' Only one side is written and the other keeps what it had, so the inventory
                    ' pass and the AD readers may run in any order.
                    clAttribute.InventoryValue = strValue
                Else
                    clAttribute.ADValue = strValue
                End If
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a value to those already held, separated by ", ". A value already listed (the same value
    ''' read from another domain controller) is not repeated.
    ''' </summary>
    Private Sub SetGenericStringAttributeCumulative(lstAttributes As List(Of ClassUserAttribute), strAttribute As String, strValue As String, boolInventoryValue As Boolean)
        Try
            SyncLock lstAttributes
                Dim clAttribute As ClassUserAttribute = GetUserAttribute(lstAttributes, strAttribute)
                ' Example: with "A, B" held, the value "B" leaves it unchanged and "C" gives "A,
                ' B, C". The check is exact and case-sensitive, and works on the text split at ",
                ' ".
                Dim strPresentValue As String = If(boolInventoryValue, clAttribute.InventoryValue, clAttribute.ADValue)

                If strPresentValue.Length = 0 Then
                    strPresentValue = strValue
                ElseIf Not strPresentValue.Split(New String() {", "}, StringSplitOptions.None).Contains(strValue) Then
                    strPresentValue &= ", " & strValue
                End If

                If boolInventoryValue Then
                    clAttribute.InventoryValue = strPresentValue
                Else
                    clAttribute.ADValue = strPresentValue
                End If
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the latest date given for the attribute (each domain controller gives its own). A value
    ''' that is not a date (such as "0") is kept only while nothing else is held.
    ''' </summary>
    Private Sub VerifyMostRecentDate(lstAttributes As List(Of ClassUserAttribute), strAttribute As String, strDate As String, boolInventoryValue As Boolean)
        Try
            SyncLock lstAttributes
                Dim clAttribute As ClassUserAttribute = GetUserAttribute(lstAttributes, strAttribute)
                Dim strPresentDate As String = If(boolInventoryValue, clAttribute.InventoryValue, clAttribute.ADValue)

                ' A value is stored when nothing is held, even a non-date such as "0". A date also
                ' replaces a held non-date, or replaces a held date that is earlier. A non-date
                ' never replaces a held value. The comparison uses CDate with the current culture.
                If strPresentDate.Length = 0 OrElse (IsDate(strDate) AndAlso (Not IsDate(strPresentDate) OrElse CDate(strDate) > CDate(strPresentDate))) Then
                    If boolInventoryValue Then
                        clAttribute.InventoryValue = strDate
                    Else
                        clAttribute.ADValue = strDate
                    End If
                End If
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the count to the one already held for the attribute (counters are kept per domain
    ''' controller, so the total is their sum).
    ''' </summary>
    Private Sub AddCounterNumber(lstAttributes As List(Of ClassUserAttribute), strAttribute As String, strNumber As String, boolInventoryValue As Boolean)
        Try
            SyncLock lstAttributes
                Dim clAttribute As ClassUserAttribute = GetUserAttribute(lstAttributes, strAttribute)
                Dim strPresentNumber As String = If(boolInventoryValue, clAttribute.InventoryValue, clAttribute.ADValue)
                ' The new count must convert with CLng. Otherwise the exception is logged and the
                ' row keeps its old value.
                Dim lngTotal As Long = CLng(strNumber)

                ' With "3" held, adding "2" gives "5". With "" held (a new row), IsNumeric fails
                ' and the total is just "2".
                If IsNumeric(strPresentNumber) Then lngTotal += CLng(strPresentNumber)

                If boolInventoryValue Then
                    clAttribute.InventoryValue = lngTotal.ToString
                Else
                    clAttribute.ADValue = lngTotal.ToString
                End If
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the group as found in the inventory (boolInventoryValue True) or in AD, adding it when
    ''' missing. The group type comes from the inventory's groups.
    ''' </summary>
    Private Sub AddGroupToList(strGroupName As String, boolPrimaryGroup As Boolean, boolInventoryValue As Boolean)
        Try
            SyncLock lstOfClassGroupsThatUserBelongs
                ' Group names are compared ignoring case, unlike attribute names. A group reached
                ' both through memberOf and as the primary group ends up as one row.
                Dim clGroup As ClassGroupsThatUserBelongs = lstOfClassGroupsThatUserBelongs.Find(Function(clItem) String.Equals(clItem.GroupName, strGroupName, StringComparison.OrdinalIgnoreCase))

                If clGroup Is Nothing Then
                    clGroup = New ClassGroupsThatUserBelongs With {.GroupName = strGroupName}
                    Dim clGroupAttributes As PublicVariables.ClassGroupAttributes = lstDomainGroupsAttributes.Find(Function(clItem) String.Equals(clItem.Name, strGroupName, StringComparison.OrdinalIgnoreCase))
                    If clGroupAttributes IsNot Nothing Then clGroup.GroupType = clGroupAttributes.GroupTypeDescription
                    lstOfClassGroupsThatUserBelongs.Add(clGroup)
                End If

                ' PrimaryGroup is only ever set to True, never reset, so once any source reports
                ' it the row keeps it.
                If boolPrimaryGroup Then clGroup.PrimaryGroup = True
                If boolInventoryValue Then
                    clGroup.InInventory = True
                Else
                    clGroup.InAD = True
                End If
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub PutUserAttibutesInListView()
        Call PutAttributesInListView(lvUserAttributes, lstOfClassUserAttributes)
    End Sub

    Private Sub PutUserMailAttibutesInListView()
        Call PutAttributesInListView(LVUserMailAttributes, lstOfClassUserMailAttributes)
    End Sub

    ''' <summary>
    ''' Shows the attributes in their presentation order: description (or name), inventory value and
    ''' AD value.
    ''' </summary>
    Private Sub PutAttributesInListView(lvListView As ListView, lstAttributes As List(Of ClassUserAttribute))
        Try
            ' BeginUpdate comes before Clear, and EndUpdate sits in Finally, so the list repaints
            ' even when filling fails.
            lvListView.BeginUpdate()
            lvListView.Items.Clear()
            ' The OrderBy query is enumerated inside the lock, so reader threads wait until every
            ' row has been copied into items.
            SyncLock lstAttributes
                ' Example: rows with orders 5, 1 and 1 show the two order-1 rows first, by
                ' attribute name, then the order-5 row.
                For Each clAttribute As ClassUserAttribute In lstAttributes.OrderBy(Function(clItem) clItem.PresentationOrder).ThenBy(Function(clItem) clItem.Attribute)
                    ' Falls back to the raw attribute name when GetAttributeDescription gave "".
                    Dim lviAttribute As New ListViewItem(If(clAttribute.AttributeDescription.Length > 0, clAttribute.AttributeDescription, clAttribute.Attribute))
                    lviAttribute.SubItems.Add(clAttribute.InventoryValue)
                    lviAttribute.SubItems.Add(clAttribute.ADValue)
                    lvListView.Items.Add(lviAttribute)
                Next
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        Finally
            lvListView.EndUpdate()
        End Try
    End Sub

    ''' <summary>
    ''' Shows the groups by name. The AD column stays empty until the AD readers have finished.
    ''' </summary>
    Private Sub PutGroupsThatUserBelongsInListView()
        Try
            lvUserGroups.BeginUpdate()
            lvUserGroups.Items.Clear()
            SyncLock lstOfClassGroupsThatUserBelongs
                For Each clGroup As ClassGroupsThatUserBelongs In lstOfClassGroupsThatUserBelongs.OrderBy(Function(clItem) clItem.GroupName)
                    Dim lviGroup As New ListViewItem(clGroup.GroupName)
                    lviGroup.SubItems.Add(If(clGroup.InInventory, "Yes", "No"))
                    ' Until TmrShowADInformation_Tick sets boolUserInformationFromADRead, InAD
                    ' could still be False only because the readers have not reached the group.
                    ' The cell is left blank rather than showing "No".
                    lviGroup.SubItems.Add(If(boolUserInformationFromADRead, If(clGroup.InAD, "Yes", "No"), ""))
                    lviGroup.SubItems.Add(If(clGroup.PrimaryGroup, "Yes", "No"))
                    lviGroup.SubItems.Add(clGroup.GroupType)
                    lvUserGroups.Items.Add(lviGroup)
                Next
            End SyncLock
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        Finally
            lvUserGroups.EndUpdate()
        End Try
    End Sub

#End Region

#Region "AD data (reader threads)"

    ''' <summary>
    ''' Starts one of the AD readers in its own thread (kept in lstThreads) and the timer that shows
    ''' their results. The readers only fill lists; they never touch a control. When the program holds
    ''' credentials for the inventoried forest the entry is bound with them, otherwise with the
    ''' logged-on account.
    ''' </summary>
    Private Sub ExecuteProcedureInAThread(strProcedureName As String, deADEntry As DirectoryEntry)
        Try
            ' Rebuilds the entry from the same Path with the stored user and password and Secure
            ' authentication. When no user is stored, the passed entry is used as it is.
            If Not String.IsNullOrEmpty(strUserLDAPToInventory) Then
                deADEntry = New DirectoryEntry(deADEntry.Path, strUserLDAPToInventory, strPasswdUserLDAPToInventory, AuthenticationTypes.Secure)
            End If

            Dim prcProcedure As ThreadStart
            ' The lambda captures deADEntry after any rebinding. An unknown name returns before
            ' any thread or timer starts.
            Select Case strProcedureName
                Case "ReadDomainInformtionFromAD"
                    prcProcedure = Sub() ReadDomainInformtionFromAD(deADEntry)
                Case "ReadGroupsInformationFromAD"
                    prcProcedure = Sub() ReadGroupsInformationFromAD(deADEntry)
                Case "ReadUserInformationFromAD"
                    prcProcedure = Sub() ReadUserInformationFromAD(deADEntry)
                Case Else
                    Exit Sub
            End Select

            ' With boolUseThreading False the reader runs on the calling thread and is not added
            ' to lstThreads. In that mode the domain and group readers must be started before the
            ' user reader, which waits on their flags.
            If boolUseThreading Then
                thrExecutionThread = New Thread(prcProcedure) With {.IsBackground = True}
                lstThreads.Add(thrExecutionThread)
                thrExecutionThread.Start()
            Else
                prcProcedure.Invoke()
            End If

            ' Each call starts the timer; starting it while it already runs changes nothing.
            TmrShowADInformation.Start()
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the domain's lockout duration and maximum password age, used to work out the live
    ''' "Account Locked" and "Password Expiration Date" values.
    ''' </summary>
    Private Sub ReadDomainInformtionFromAD(deDomain As DirectoryEntry)
        Try
            ' GetTimeFromNano turns the value into seconds. ReadUserInformationFromAD works out
            ' "AccountLocked" only when this is above 0.
            lngPresentInventoryDomainLockoutDurationInSeconds = GetTimeFromNano(ConvertADPropertyToLong(deDomain.Properties("lockoutDuration").Value, ""), "Seconds")

            ' maxPwdAge is a negative interval; Long.MinValue means the password never expires.
            Dim lngMaxPwdAge As Long = ConvertADPropertyToLong(deDomain.Properties("maxPwdAge").Value, "")
            ' Only a value strictly between Long.MinValue and 0 is kept, negated to a positive
            ' interval. Any other value leaves lngPresentInventoryDomainmaxPwdAge as it was, and
            ' the user reader then computes no expiration date while it is not above 0.
            If lngMaxPwdAge < 0 AndAlso lngMaxPwdAge > Long.MinValue Then lngPresentInventoryDomainmaxPwdAge = -lngMaxPwdAge
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        Finally
            ' Set even on failure, so the user readers waiting for it go on.
            boolDomainInformtionFromADRead = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads every group of the domain into lstObjectGUIDOfGroups, to name the user's primary group.
    ''' </summary>
    Private Sub ReadGroupsInformationFromAD(deDomain As DirectoryEntry)
        Try
            ' Setting PageSize turns on paged search, so a domain with more groups than one server
            ' page still returns all of them.
            Dim dsGroupSearcher As New DirectorySearcher(deDomain) With {.Filter = "(objectClass=group)", .PageSize = 1000}
            srGroupSearchResultCollection = dsGroupSearcher.FindAll()
            ' GetGroupInformation fills lstObjectGUIDOfGroups, which the user reader searches for
            ' the primary group.
            For Each srGroupSearchResult In srGroupSearchResultCollection
                Call GetGroupInformation(srGroupSearchResult)
            Next
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        Finally
            ' Runs in Finally, so the collection is released and the flag set even when the search
            ' fails. The user readers waiting on the flag then go on.
            If srGroupSearchResultCollection IsNot Nothing Then srGroupSearchResultCollection.Dispose()
            boolGroupsInformationFromADRead = True
        End Try
    End Sub

    ''' <summary>
    ''' Reads the user (found by its objectGUID) on one domain controller and puts its live values in
    ''' the lists, shown the way GetUserInformation shows the inventory's values.
    ''' </summary>
    Private Sub ReadUserInformationFromAD(deDomainController As DirectoryEntry)
        Try
            ' The domain policy and the domain groups are needed below.
            Do Until boolDomainInformtionFromADRead AndAlso boolGroupsInformationFromADRead
                Thread.Sleep(100)
            Loop

            ' The user is searched by objectGUID, converted to the escaped octet form an LDAP
            ' filter needs. The same user is found on every domain controller even after a rename
            ' or move.
            Dim dsUserSearcher As New DirectorySearcher(deDomainController) With {.Filter = "(objectGUID=" & GetGUIDOctetStringFromGUIDString(strUserObjectGUID) & ")"}
            Dim srUserSearchResult As SearchResult = dsUserSearcher.FindOne()
            ' A user not present on this controller adds nothing to the lists.
            If srUserSearchResult Is Nothing Then Exit Sub
            Dim deUser As DirectoryEntry = srUserSearchResult.GetDirectoryEntry()
            ' Both locals alias the shared lists. Every write below goes through the locked
            ' setters.
            Dim lstUser As List(Of ClassUserAttribute) = lstOfClassUserAttributes
            Dim lstMail As List(Of ClassUserAttribute) = lstOfClassUserMailAttributes
            Dim strValue As String

            ' ---------------- User attributes ----------------
            Dim lngUserAccountControl As Long = 0
            ' Standard userAccountControl bits: 2 disabled, 32 password not required, 65536
            ' password never expires. Example: 66050 (65536 + 512 + 2) gives EnabledAccount "No",
            ' PasswordRequired "Yes" and PasswordExpires "Never".
            If deUser.Properties("userAccountControl").Count > 0 Then lngUserAccountControl = CLng(deUser.Properties("userAccountControl").Value)
            SetGenericStringAttribute(lstUser, "EnabledAccount", If((lngUserAccountControl And 2) = 2, "No", "Yes"), False)
            SetGenericStringAttribute(lstUser, "PasswordRequired", If((lngUserAccountControl And 32) = 32, "No", "Yes"), False)
            SetGenericStringAttribute(lstUser, "PasswordExpires", If((lngUserAccountControl And 65536) = 65536, "Never", "Yes"), False)
            SetGenericStringAttribute(lstUser, "UserCanChangePassword", If(GetUserCanChangePasswordStatus(deUser) = "True", "Yes", "No"), False)

            If deUser.Properties("lockoutTime").Count > 0 Then
                VerifyMostRecentDate(lstUser, "lockoutTime", GetADAttributeValue(deUser, "lockoutTime", "2.5.5.16", "65"), False)
                ' With a domain lockout duration of 0 or less, the account shows "No" without
                ' calling GetLockOutAccountStatus.
                Dim boolAccountLocked As Boolean = lngPresentInventoryDomainLockoutDurationInSeconds > 0 AndAlso GetLockOutAccountStatus(deUser.Properties("lockoutTime").Value, lngPresentInventoryDomainLockoutDurationInSeconds)
                SetGenericStringAttribute(lstUser, "AccountLocked", If(boolAccountLocked, "Yes", "No"), False)
            End If

            For Each strAttribute As String In {"badPasswordTime", "pwdLastSet", "lastLogon", "whenCreated", "whenChanged"}
                If strAttribute.StartsWith("when") Then
                    strValue = GetADAttributeValue(deUser, strAttribute, "2.5.5.11", "24")
                Else
                    strValue = GetADAttributeValue(deUser, strAttribute, "2.5.5.16", "65")
                End If
                If IsDate(strValue) Then VerifyMostRecentDate(lstUser, strAttribute, strValue, False)
            Next

            ' Computed as the inventory computes it: pwdLastSet plus maxPwdAge, unless it never expires.
            strValue = "0"
            ' Three conditions must hold: pwdLastSet is present, maxPwdAge is positive and the
            ' never-expires bit is clear. Otherwise strValue stays "0", IsDate fails and nothing
            ' is stored.
            If deUser.Properties("pwdLastSet").Count > 0 AndAlso lngPresentInventoryDomainmaxPwdAge > 0 AndAlso (lngUserAccountControl And 65536) = 0 Then
                strValue = ConvertValueToUniversalDateTime(deUser.Properties("pwdLastSet").Value, lngPresentInventoryDomainmaxPwdAge)
            End If
            If IsDate(strValue) Then VerifyMostRecentDate(lstUser, "passwordExpirationDate", strValue, False)

            For Each strAttribute As String In {"badPwdCount", "logonCount"}
                ' Counts are summed across controllers: badPwdCount 1 on one and 2 on another
                ' shows 3.
                If deUser.Properties(strAttribute).Count > 0 Then AddCounterNumber(lstUser, strAttribute, GetADNumber(deUser.Properties(strAttribute).Value).ToString, False)
            Next

            If deUser.Properties("logonHours").Count > 0 Then
                strValue = GetADAttributeValue(deUser, "logonHours", "2.5.5.10", "4").Trim
                ' Only text equal to 42 "F" characters counts as "No Restrictions". Any other text
                ' shows "Restricted".
                SetGenericStringAttribute(lstUser, "logonHours", If(strValue = New String("F"c, 42), "No Restrictions", "Restricted"), False)
            End If
            If deUser.Properties("accountExpires").Count > 0 Then
                SetGenericStringAttribute(lstUser, "accountExpires", GetADAttributeValue(deUser, "accountExpires", "2.5.5.16", "65"), False)
            End If
            If deUser.Properties("adminCount").Count > 0 Then
                ' Only "1" is "Yes"; any other value is "No".
                SetGenericStringAttribute(lstUser, "adminCount", If(deUser.Properties("adminCount").Value.ToString.Trim = "1", "Yes", "No"), False)
            End If
            ' Only the first description value is used, and an empty or blank one is skipped.
            If deUser.Properties("description").Count > 0 AndAlso deUser.Properties("description")(0).ToString.Trim.Length > 0 Then
                SetGenericStringAttribute(lstUser, "description", deUser.Properties("description")(0).ToString.Trim, False)
            End If

            ' ---------------- Groups ----------------
            For Each objGroupDN As Object In deUser.Properties("memberOf")
                ' Each group DN is reduced to its first RDN name. Two groups with the same name in
                ' different containers therefore merge into one row.
                AddGroupToList(GetNameFromDN(objGroupDN.ToString), False, False)
            Next
            If deUser.Properties("primaryGroupID").Count > 0 Then
                strValue = deUser.Properties("primaryGroupID").Value.ToString
                ' Each entry of lstObjectGUIDOfGroups holds GUID, SID and Name.
                Dim lstPrimaryGroup As List(Of String) = lstObjectGUIDOfGroups.Find(Function(lstGroup) GetRIDFromObjectSID(lstGroup(1)) = strValue)
                If lstPrimaryGroup IsNot Nothing Then AddGroupToList(lstPrimaryGroup(2), True, False)
            End If

            ' ---------------- Exchange attributes ----------------
            For Each strAttribute As String In {"homeMDB", "altRecipient", "altRecipientBL"}
                ' Single-valued links: only the first value's name is kept.
                If deUser.Properties(strAttribute).Count > 0 Then SetGenericStringAttribute(lstMail, strAttribute, GetNameFromDN(deUser.Properties(strAttribute)(0).ToString), False)
            Next
            For Each strAttribute As String In {"authOrig", "authOrigBL", "unauthOrig", "unauthOrigBL", "dlMemSubmitPerms", "dlMemRejectPerms", "publicDelegates", "publicDelegatesBL"}
                For Each objDN As Object In deUser.Properties(strAttribute)
                    ' Multi-valued links: every value's name is added, without repeats.
                    SetGenericStringAttributeCumulative(lstMail, strAttribute, GetNameFromDN(objDN.ToString), False)
                Next
            Next
            For Each strAttribute As String In {"mailNickname", "msExchHideFromAddressLists", "mDBUseDefaults", "msExchArchiveName", "msExchUserCulture", "msExchLitigationHoldOwner"}
                ' The first value is stored only when it is not empty.
                If deUser.Properties(strAttribute).Count > 0 AndAlso deUser.Properties(strAttribute)(0).ToString.Length > 0 Then
                    SetGenericStringAttribute(lstMail, strAttribute, deUser.Properties(strAttribute)(0).ToString, False)
                End If
            Next
            If deUser.Properties("deliverAndRedirect").Count > 0 AndAlso deUser.Properties("deliverAndRedirect").Value.ToString = "True" Then
                SetGenericStringAttribute(lstMail, "deliverAndRedirect", "True", False)
            End If
            For Each strAttribute As String In {"submissionContLength", "delivContLength", "mDBStorageQuota", "mDBOverQuotaLimit", "mDBOverHardQuotaLimit", "msExchDumpsterQuota", "msExchDumpsterWarningQuota"}
                If deUser.Properties(strAttribute).Count > 0 Then SetGenericStringAttribute(lstMail, strAttribute, FormatIntNumber(GetADNumber(deUser.Properties(strAttribute).Value)), False)
            Next
            For Each strAttribute As String In {"msExchRecipientDisplayType", "msExchRecipientTypeDetails", "msExchRemoteRecipientType"}
                If deUser.Properties(strAttribute).Count > 0 Then
                    ' Each Get...Type helper gives "" for a value it does not map, and then
                    ' nothing is stored.
                    Dim lngRecipientValue As Long = GetADNumber(deUser.Properties(strAttribute).Value)
                    Select Case strAttribute
                        Case "msExchRecipientDisplayType"
                            strValue = GetExchangeRecipientDisplayType(lngRecipientValue)
                        Case "msExchRecipientTypeDetails"
                            strValue = GetExchangeRecipientTypeDetails(lngRecipientValue)
                        Case Else
                            strValue = GetExchangeRemoteRecipientType(lngRecipientValue)
                    End Select
                    If strValue.Length > 0 Then SetGenericStringAttribute(lstMail, strAttribute, strValue, False)
                End If
            Next
            If deUser.Properties("msExchUserAccountControl").Count > 0 Then
                ' Only "0" and "2" map; any other value leaves no row.
                Select Case deUser.Properties("msExchUserAccountControl").Value.ToString
                    Case "0"
                        SetGenericStringAttribute(lstMail, "msExchUserAccountControl", "Yes", False)
                    Case "2"
                        SetGenericStringAttribute(lstMail, "msExchUserAccountControl", "No", False)
                End Select
            End If
            If deUser.Properties("garbageCollPeriod").Count > 0 Then
                ' Seconds divided by 86400 give days. Example: 1209600 gives 14. The conversion to
                ' Int64 rounds to the nearest whole day.
                SetGenericStringAttribute(lstMail, "garbageCollPeriod", FormatIntNumber(CType(GetADNumber(deUser.Properties("garbageCollPeriod").Value) / 86400, Int64)), False)
            End If
            If deUser.Properties("deletedItemFlags").Count > 0 Then
                ' Any code besides 0, 3 and 5 is shown as "Unknown".
                Select Case deUser.Properties("deletedItemFlags").Value.ToString.Trim
                    Case "0"
                        strValue = "Exchange Default"
                    Case "3"
                        strValue = "Retain Until Backup Or a Custom Period"
                    Case "5"
                        strValue = "Retain For a Custom Period"
                    Case Else
                        strValue = "Unknown"
                End Select
                SetGenericStringAttribute(lstMail, "deletedItemFlags", strValue, False)
            End If
            ' Each value has the shape name§flag...; the protocol is listed when the flag is "1".
            For Each objProtocolSetting As Object In deUser.Properties("protocolSettings")
                strValue = objProtocolSetting.ToString
                ' Needs the "§" after the first character and at least one character after it. A
                ' setting ending in "§0" is skipped.
                If strValue.IndexOf("§") > 0 AndAlso strValue.Length > strValue.IndexOf("§") + 1 AndAlso strValue.Substring(strValue.IndexOf("§") + 1, 1) = "1" Then
                    SetGenericStringAttributeCumulative(lstMail, "protocolSettings", strValue.Substring(0, strValue.IndexOf("§")), False)
                End If
            Next
            If deUser.Properties("msExchELCMailboxFlags").Count > 0 Then
                Dim lngMailboxFlags As Long = GetADNumber(deUser.Properties("msExchELCMailboxFlags").Value)
                ' Each set flag has its own entry, named by the flag in hex (16 is H10).
                For Each intFlag As Integer In {2, 4, 8, 16, 32, 128, 256, 512, 1024}
                    ' Only the nine listed bits are checked. Example: 144 (128 + 16) sets
                    ' msExchELCMailboxFlagsH80 and msExchELCMailboxFlagsH10.
                    If (lngMailboxFlags And intFlag) = intFlag Then SetGenericStringAttribute(lstMail, "msExchELCMailboxFlagsH" & Hex(intFlag), "True", False)
                Next
            End If
            For Each strAttribute As String In {"msExchLitigationHoldDate", "msExchWhenMailboxCreated"}
                ' GetADAttributeValue returns "" for an unset attribute, which IsDate then skips.
                strValue = GetADAttributeValue(deUser, strAttribute, "2.5.5.11", "24")
                If IsDate(strValue) Then VerifyMostRecentDate(lstMail, strAttribute, strValue, False)
            Next
            ' SMTP (upper case) marks the primary address, any other prefix a secondary one.
            For Each objProxyAddress As Object In deUser.Properties("proxyAddresses")
                strValue = objProxyAddress.ToString
                If strValue.IndexOf(":") > 0 Then
                    ' The prefix test is case-sensitive: "SMTP:" goes to proxyAddressesPA, while
                    ' "smtp:" or any other prefix goes to proxyAddressesSA. The whole value,
                    ' prefix included, is stored.
                    SetGenericStringAttributeCumulative(lstMail, "proxyAddresses" & If(strValue.Substring(0, strValue.IndexOf(":")) = "SMTP", "PA", "SA"), strValue, False)
                End If
            Next
            ' The server name is the text after the last "=", as in "/o=Org/cn=Servers/cn=EX01".
            For Each objHomeServerName As Object In deUser.Properties("msExchHomeServerName")
                strValue = objHomeServerName.ToString
                ' A value with no "=" after its first character adds nothing.
                If strValue.LastIndexOf("=") > 0 Then SetGenericStringAttributeCumulative(lstMail, "msExchHomeServerName", strValue.Substring(strValue.LastIndexOf("=") + 1), False)
            Next
            ' The archive values are shown only for a user with an archive.
            If deUser.Properties("msExchArchiveGUID").Count > 0 Then
                If deUser.Properties("msExchArchiveDatabaseLink").Count > 0 Then
                    SetGenericStringAttribute(lstMail, "msExchArchiveDatabaseLink", GetNameFromDN(deUser.Properties("msExchArchiveDatabaseLink")(0).ToString), False)
                End If
                For Each strAttribute As String In {"msExchArchiveQuota", "msExchArchiveWarnQuota"}
                    If deUser.Properties(strAttribute).Count > 0 Then
                        SetGenericStringAttribute(lstMail, strAttribute, FormatIntNumber(GetADNumber(deUser.Properties(strAttribute).Value)), False)
                    Else
                        ' An archive quota that is not set is shown as "Unlimited", but only for a
                        ' user with msExchArchiveGUID.
                        SetGenericStringAttribute(lstMail, strAttribute, "Unlimited", False)
                    End If
                Next
            End If
        Catch ex As Exception
            ' An exception part way through leaves the values already set in the lists.
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' The value of an attribute converted as the inventory converts it (GetValPropVIII with the
    ''' attribute's syntax); "" when the attribute is not set.
    ''' </summary>
    Private Function GetADAttributeValue(deADObject As DirectoryEntry, strAttribute As String, strAttributeSyntax As String, strOMSyntax As String) As String
        ' Returning "" for an unset attribute lets callers skip it with their IsDate or Length
        ' checks.
        If deADObject.Properties(strAttribute).Count = 0 Then Return ""
        Return GetValPropVIII(deADObject.Properties(strAttribute), strAttribute, New List(Of String) From {strAttribute, strAttribute, strAttributeSyntax, strOMSyntax, ""})
    End Function

    ''' <summary>
    ''' A number read from AD: an integer, or a large integer (HighPart/LowPart).
    ''' </summary>
    Private Function GetADNumber(objValue As Object) As Long
        If IsNumeric(objValue) Then Return CLng(objValue)
        Return ConvertADPropertyToLong(objValue)
    End Function

    ''' <summary>
    ''' The name in the first RDN: "CN=Sales,OU=Groups,DC=x" gives Sales.
    ''' </summary>
    Private Function GetNameFromDN(strDistinguishedName As String) As String
        ' Assumes a three-character prefix such as "CN=". In "CN=Sales,OU=Groups,DC=x" the first
        ' comma is at index 8, so Substring(3, 5) gives Sales. A DN with no comma past index 3 is
        ' returned whole.
        If strDistinguishedName.IndexOf(",") > 3 Then Return strDistinguishedName.Substring(3, strDistinguishedName.IndexOf(",") - 3)
        Return strDistinguishedName
    End Function

#End Region

#Region "Form events"

    ''' <summary>
    ''' Puts the live AD values in the lists once every reader thread has ended.
    ''' </summary>
    Private Sub TmrShowADInformation_Tick(sender As Object, e As EventArgs) Handles TmrShowADInformation.Tick
        Try
            ' Every thread ever added to lstThreads is checked. With none alive, or none added
            ' because threading is off, the lists are filled on this tick.
            If lstThreads.Exists(Function(thrReader) thrReader.IsAlive) Then Exit Sub

            TmrShowADInformation.Stop()
            ' Set before the group list is drawn, so its AD column is filled.
            boolUserInformationFromADRead = True

            Call PutUserAttibutesInListView()
            Call PutUserMailAttibutesInListView()
            Call PutGroupsThatUserBelongsInListView()
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub frmUserInformation_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Call AdjustFormControlsSize()
    End Sub

    ''' <summary>
    ''' Keeps the designed layout at any size: user attributes on the left (708 of 1680 of the free
    ''' width), groups above (448 of 851 of the free height) and Exchange attributes below on the right.
    ''' </summary>
    Private Sub AdjustFormControlsSize()
        Try
            ' When minimized the client size collapses, and the widths below would come out
            ' negative.
            If Me.WindowState = FormWindowState.Minimized Then Exit Sub

            ' Example: a 1695 x 864 client area gives a left width of 708, the right column
            ' starting at 720 with width 972, and a groups height of 448. The Exchange box then
            ' starts at 458 and is 403 high.
            Dim intLeftWidth As Integer = CInt((Me.ClientSize.Width - 15) * 708 / 1680)
            Dim intRightLeft As Integer = 4 + intLeftWidth + 8
            Dim intRightWidth As Integer = Me.ClientSize.Width - intRightLeft - 3
            Dim intGroupsHeight As Integer = CInt((Me.ClientSize.Height - 13) * 448 / 851)

            grpUserAttributes.SetBounds(4, 3, intLeftWidth, Me.ClientSize.Height - 6)
            grpbGroupAttributes.SetBounds(intRightLeft, 3, intRightWidth, intGroupsHeight)
            grpbExchangeAttributes.SetBounds(intRightLeft, 3 + intGroupsHeight + 7, intRightWidth, Me.ClientSize.Height - (3 + intGroupsHeight + 7) - 3)
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Sorts a list by the clicked column as the test results lists do: the same column again
    ''' reverses the order; a column whose first cell is numeric sorts as numbers.
    ''' </summary>
    Private Sub SortListViewByColumn(lvListView As ListView, intColumn As Integer, ByRef intSortColumn As Integer, ByRef intLastSortColumn As Integer)
        ' The ByRef column fields belong to the calling list, so each list keeps its own last
        ' column and direction.
        intSortColumn = intColumn

        Try
            If lvListView.Items.Count > 0 Then
                ' Clicking the column sorted last flips the direction. Any other column starts
                ' ascending.
                If intLastSortColumn = intSortColumn Then
                    If lvListView.Sorting = SortOrder.Ascending Then
                        lvListView.Sorting = SortOrder.Descending
                    Else
                        lvListView.Sorting = SortOrder.Ascending
                    End If
                Else
                    lvListView.Sorting = SortOrder.Ascending
                End If

                ' The comparer is chosen from the first row's cell only: "12" there selects the
                ' numeric comparer for the whole column.
                If IsNumeric(lvListView.Items.Item(0).SubItems(intSortColumn).Text) Then
                    lvListView.ListViewItemSorter = New ListViewItemComparer_Number(intSortColumn, lvListView.Sorting)
                Else
                    lvListView.ListViewItemSorter = New ListViewItemComparer_String(intSortColumn, lvListView.Sorting)
                End If

                lvListView.Sort()

                ' Updated only after a sort, so a click on an empty list leaves the last column
                ' unchanged.
                intLastSortColumn = intSortColumn
            End If
        Catch ex As Exception
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub lvUserAttributes_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvUserAttributes.ColumnClick
        ' Each list passes its own pair of sort fields.
        Call SortListViewByColumn(lvUserAttributes, e.Column, lvUserAttributesSortColumn, lvUserAttributesLastSortColumn)
    End Sub

    Private Sub lvUserGroups_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles lvUserGroups.ColumnClick
        Call SortListViewByColumn(lvUserGroups, e.Column, lvUserGroupsSortColumn, lvUserGroupsLastSortColumn)
    End Sub

    Private Sub LVUserMailAttributes_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVUserMailAttributes.ColumnClick
        Call SortListViewByColumn(LVUserMailAttributes, e.Column, LVUserMailAttributesSortColumn, LVUserMailAttributesLastSortColumn)
    End Sub

    ''' <summary>
    ''' Each list has its own menu items. Select all and copy share the same helpers for every list.
    ''' </summary>
    Private Sub tsmiSelectAllLVUserAttributes_Click(sender As Object, e As EventArgs) Handles tsmiSelectAllLVUserAttributes.Click
        Call SelectAllLVItems(lvUserAttributes)
    End Sub

    Private Sub tsmiCopyLVUserAttributes_Click(sender As Object, e As EventArgs) Handles tsmiCopyLVUserAttributes.Click
        Call CopyLVItemsToClipboard(lvUserAttributes)
    End Sub

    Private Sub tsmiSelectAllLVUserGroups_Click(sender As Object, e As EventArgs) Handles tsmiSelectAllLVUserGroups.Click
        Call SelectAllLVItems(lvUserGroups)
    End Sub

    Private Sub tsmiCopyLVUserGroups_Click(sender As Object, e As EventArgs) Handles tsmiCopyLVUserGroups.Click
        Call CopyLVItemsToClipboard(lvUserGroups)
    End Sub

    Private Sub tsmiSelectAllLVUserMailAttributes_Click(sender As Object, e As EventArgs) Handles tsmiSelectAllLVUserMailAttributes.Click
        Call SelectAllLVItems(LVUserMailAttributes)
    End Sub

    Private Sub tsmiCopyLVUserMailAttributes_Click(sender As Object, e As EventArgs) Handles tsmiCopyLVUserMailAttributes.Click
        Call CopyLVItemsToClipboard(LVUserMailAttributes)
    End Sub

#End Region

End Class
