' Fills the user information form for one selected user. It first resets the photo, the identity
' labels and both list views, then loads the user's stored name/value attribute rows for the
' current inventory. When the machine is joined to a domain, it also starts live LDAP reads
' against the domain and against each recorded domain controller. A large Select Case then turns
' each stored row into display text and routes it to one of three places: account attributes into
' lstOfClassUserAttributes, mailbox attributes into lstOfClassUserMailAttributes, and group names
' into the group list. Archive values are collected during the loop and applied only after it
' ends. The three list views are filled last, so any exception raised earlier skips them and is
' only logged.
Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.IO

Partial Public Class frmUserInformation
    Inherits Form

    ''' <summary>
    ''' Reads strSelectedTestResultUserGUID and lngIDInventory as the key of the stored rows and
    ''' writes strUserObjectGUID and the shared attribute lists, which the three Put…InListView
    ''' calls at the end turn into the visible lists.
    ''' </summary>
    Private Sub GetUserInformation()
        ' Each inner list is one stored row: index 0 holds the attribute name and index 1 its
        ' value as text. Every Case below reads only these two positions, so a row with fewer than
        ' two items would raise an exception and end up in the Catch block.
        Dim TableUserInformation As New List(Of List(Of String))
        Dim TableRowUserInformation As New List(Of String)
        ' Receives the photo bytes that HexToBin produces from the hex text of the thumbnailPhoto
        ' row.
        Dim binaryData As Byte()
        Dim strDistinguishedName As String = ""
        ' strTrustees, strAclSa and strGrantTrusteeAces are scratch strings shared by several Case
        ' branches. Each branch reassigns them before use, so nothing carries over from one row to
        ' the next.
        Dim strTrustees As String = ""
        Dim strAclSa As String = ""
        Dim strGrantTrusteeAces As String = ""
        Dim strProtocolSettingName As String = ""
        ' The archive values are only gathered while the rows are scanned. They are acted on after
        ' the loop because the row that enables them (msExchArchiveGUID) may arrive before or
        ' after the rows carrying the archive database link and quotas.
        Dim strArchiveDatabaseLink As String = ""
        Dim strArchiveName As String = ""
        Dim strArchiveDisplayName As String = ""
        Dim strArchiveQuota As String = ""
        Dim strArchiveWarnQuota As String = ""

        Try
            ' Restores every display field to its default first, so a field that has no matching
            ' row shows its label and an empty value rather than whatever an earlier call left
            ' there.
            pbUserPhoto.Image = My.Resources.user_256x256_PNG
            pbUserPhoto.Tag = "No Photo"
            lblName.Text = "Name:"
            lblNameData.Text = ""
            lblUserPrincipalName.Text = "User Principal Name:"
            lblUserPrincipalNameData.Text = ""
            lblSAMAccountName.Text = "SAM Account Name:"
            lblSAMAccountNameData.Text = ""
            lblMail.Text = "E-Mail:"
            lblMailData.Text = ""
            lblDescription.Text = "Description:"
            lblDescriptionData.Text = ""

            ' Both list views are emptied here; they are repopulated only by the Put…InListView
            ' calls at the very end of the Try block.
            lvUserAttributes.Items.Clear()
            lvUserGroups.Items.Clear()

            ' The rows come back one attribute per row rather than grouped, so an attribute can
            ' appear more than once and each occurrence is handled separately by the loop below.
            TableUserInformation = SelectRecords.GetAdObjectPropertiesNOTGROUPED(strSelectedTestResultUserGUID, lngIDInventory)

            ' The live directory reads only run on a domain-joined machine; on any other machine,
            ' only the stored rows are used to fill the form.
            If boolComputerIsConnectedToADomain = True Then
                ' The domain controller names for this inventory come from the stored data, not
                ' from a live lookup, so only controllers recorded for lngIDInventory are queried.
                lstOfClassDomainControllersAttributes = SelectRecords.GetInventoryDomainControllersNames(CInt(lngIDInventory))

                ' Get the UserObjectGUID
                For Each TableRowUserInformation In TableUserInformation
                    ' Only the first objectGUID row is used because the loop exits as soon as it
                    ' finds one. The value lands in the shared field strUserObjectGUID before any
                    ' of the reads below are started.
                    If TableRowUserInformation(0) = "objectGUID" Then
                        strUserObjectGUID = TableRowUserInformation(1)
                        Exit For
                    End If
                Next

                Dim DirectoryEntryForDomainC As DirectoryEntry = Nothing
                Dim DirectoryEntryForDomainUser As DirectoryEntry = Nothing

                ' Points to the Domain
                DirectoryEntryForDomainC = New DirectoryEntry("LDAP://" & strPresentInventoryDomainName)

                ' The procedures to run are named by string, and both domain-level reads receive
                ' the same DirectoryEntry bound to the inventory's domain name. Whether each call
                ' completes before the next one starts depends on ExecuteProcedureInAThread.
                ExecuteProcedureInAThread("ReadDomainInformtionFromAD", DirectoryEntryForDomainC)

                ExecuteProcedureInAThread("ReadGroupsInformationFromAD", DirectoryEntryForDomainC)

                ' Read the User Information for each DC
                For Each DomainControllerAttributes As PublicVariables.ClassDomainControllersAttributes In lstOfClassDomainControllersAttributes
                    ' Points to the Domain Controller
                    DirectoryEntryForDomainUser = New DirectoryEntry("LDAP://" & DomainControllerAttributes.DomainControllerName)

                    ' The user read is started once per domain controller, and each run gets its
                    ' own DirectoryEntry bound to that controller's name rather than to the
                    ' domain. With two controllers, for example, ReadUserInformationFromAD is
                    ' started twice.
                    ExecuteProcedureInAThread("ReadUserInformationFromAD", DirectoryEntryForDomainUser)
                Next
            End If

            ' Walks every stored row in the order returned. A row whose name matches no Case is
            ' ignored. When a name repeats, each occurrence is processed again, so for the label
            ' cases the last non-blank value wins.
            For Each TableRowUserInformation In TableUserInformation

                Select Case TableRowUserInformation(0)
                    Case "thumbnailPhoto"
                        ' A non-empty value is treated as hex text, converted to bytes and decoded
                        ' as an image. A value that is not a decodable image raises an exception,
                        ' which aborts the whole method through the Catch. An empty value restores
                        ' the default picture.
                        If TableRowUserInformation(1).Length > 0 Then
                            binaryData = GeneralFunctionModule.HexToBin(TableRowUserInformation(1))
                            pbUserPhoto.Image = Image.FromStream(New System.IO.MemoryStream(binaryData))
                        Else
                            pbUserPhoto.Image = My.Resources.user_256x256_PNG
                            pbUserPhoto.Tag = "No Photo"
                        End If
                    Case "badPasswordTime"
                        ' Date attributes reach VerifyMostRecentDate only when IsDate accepts the
                        ' text, which follows the current culture's date formats. Any text it
                        ' rejects is silently skipped rather than recorded.
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "badPwdCount"
                        ' Counter attributes are passed to AddCounterNumber only when the text is
                        ' numeric; anything else, including an empty value, is dropped without a
                        ' trace.
                        If IsNumeric(TableRowUserInformation(1)) = True Then
                            AddCounterNumber(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "pwdLastSet"
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "passwordExpirationDate"
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "UAC_17_DONT_EXPIRE_PASSWORD"
                        ' The flag is stored under the new name PasswordExpires, with the meaning
                        ' flipped: a trimmed "1" becomes "Never", and any other text, including
                        ' empty, becomes "Yes".
                        If TableRowUserInformation(1).Trim = "1" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, "PasswordExpires", "Never", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, "PasswordExpires", "Yes", True)
                        End If

                    Case "lastLogon"
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "logonCount"
                        If IsNumeric(TableRowUserInformation(1)) = True Then
                            AddCounterNumber(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "logonHours"
                        ' Only an exact match of the trimmed value against the fixed hex literal
                        ' yields "No Restrictions". Any other value, including an empty one or the
                        ' same text in lower case, is shown as "Restricted".
                        If TableRowUserInformation(1).Trim = "FFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFFF" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "No Restrictions", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "Restricted", True)
                        End If
                    Case "accountExpires"
                        ' accountExpires is the one timestamp-like value passed through unchanged,
                        ' with no IsDate check and no conversion.
                        SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                    Case "adminCount"
                        ' Only a trimmed "1" counts as Yes; "0", an empty value or anything else
                        ' is shown as No.
                        If TableRowUserInformation(1).Trim = "1" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "Yes", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "No", True)
                        End If
                    Case "whenCreated"
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "whenChanged"
                        If IsDate(TableRowUserInformation(1)) = True Then
                            VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        End If
                    Case "UAC_06_PASSWD_NOTREQD"
                        ' The stored flag is inverted here: a trimmed "0" means the flag is off,
                        ' which is displayed as PasswordRequired = Yes, while any other value is
                        ' displayed as No.
                        If TableRowUserInformation(1).Trim = "0" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, "PasswordRequired", "Yes", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, "PasswordRequired", "No", True)
                        End If
                    Case "UserCanChangePassword"
                        ' The comparison is against the exact text "True", so "true" or "TRUE"
                        ' would be shown as No.
                        If TableRowUserInformation(1).Trim = "True" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "Yes", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "No", True)
                        End If
                    Case "primaryGroupID"
                        Dim strUserGroupName As String = ""
                        ' The numeric primary group id is resolved to a name through the stored
                        ' inventory data. A blank result adds nothing, and a found name goes to
                        ' AddGroupToList with the second argument True, unlike the memberOf groups
                        ' below.
                        If TableRowUserInformation(1).Trim.Length > 0 Then
                            strUserGroupName = SelectRecords.GetUserPrimaryGroup(lngIDInventory, TableRowUserInformation(1).Trim)
                            If strUserGroupName.Trim.Length > 0 Then
                                AddGroupToList(strUserGroupName, True, True)
                            End If
                        End If
                    Case "memberOf"
                        If TableRowUserInformation(1).Trim.Length > 0 Then
                            Dim strAttribute As String = TableRowUserInformation(1).Trim
                            Dim strGroupName As String = ""
                            ' A value ending in ";" is treated as a list of distinguished names.
                            ' For example, "CN=G1,OU=X;CN=G2,OU=Y;" yields G1 and then G2, each
                            ' being the text between "CN=" and the first comma.
                            If strAttribute.EndsWith(";") Then
                                While strAttribute.Length > 0
                                    ' Only entries that start with the exact text "CN=" produce a
                                    ' group; other entries are stepped over without adding
                                    ' anything.
                                    If strAttribute.Substring(0, 3) = "CN=" Then
                                        ' 13/09/2017 ADD "Boolean" Parameter ==>> To Carry Out the Process Only on a Given Dataset 
                                        strGroupName = strAttribute.Substring(3, strAttribute.IndexOf(",") - 3)
                                        AddGroupToList(strGroupName, False, True)
                                    End If
                                    ' Drops everything up to and including the first ";", so the
                                    ' next pass looks at the following entry. The loop ends once
                                    ' the trailing ";" has been consumed and the string is empty.
                                    strAttribute = strAttribute.Substring(strAttribute.IndexOf(";") + 1)
                                End While
                            Else
                                ' 13/09/2017 ADD "Boolean" Parameter ==>> To Carry Out the Process Only on a Given Dataset 
                                strGroupName = strAttribute.Substring(3, strAttribute.IndexOf(",") - 3)
                                ' A value without a trailing ";" is taken as a single
                                ' distinguished name: "CN=G1,OU=X" gives G1. The second argument
                                ' False is what distinguishes memberOf groups from the primary
                                ' group added above.
                                AddGroupToList(strGroupName, False, True)
                            End If
                        End If
                    Case "name"
                        ' Identity labels are overwritten only by non-blank trimmed values, so a
                        ' blank row leaves the empty text set at the top of the method.
                        Dim strName As String = TableRowUserInformation(1).Trim
                        If strName.Length > 0 Then
                            lblNameData.Text = strName
                        End If
                    Case "userPrincipalName"
                        Dim strUserPrincipalName As String = TableRowUserInformation(1).Trim
                        If strUserPrincipalName.Length > 0 Then
                            lblUserPrincipalNameData.Text = strUserPrincipalName
                        End If
                    Case "sAMAccountName"
                        Dim strSAMAccountName As String = TableRowUserInformation(1).Trim
                        If strSAMAccountName.Length > 0 Then
                            lblSAMAccountNameData.Text = strSAMAccountName
                        End If
                    Case "mail"
                        Dim strMail As String = TableRowUserInformation(1).Trim
                        If strMail.Length > 0 Then
                            lblMailData.Text = strMail
                        End If
                    Case "description"
                        Dim strDescription As String = TableRowUserInformation(1).Trim
                        If strDescription.Length > 0 Then
                            lblDescriptionData.Text = strDescription
                            ' The description is the one identity value that is both shown in its
                            ' label and also recorded as a user attribute.
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), strDescription, True)
                        End If
                    Case "UAC_02_ACCOUNTDISABLE"
                        ' The disabled flag is stored under the name EnabledAccount with the
                        ' opposite sense: a trimmed "1" gives "No", and any other value gives
                        ' "Yes".
                        If TableRowUserInformation(1).Trim = "1" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, "EnabledAccount", "No", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, "EnabledAccount", "Yes", True)
                        End If
                    Case "AccountLocked"
                        ' Only the exact text "False" means not locked; any other value, including
                        ' an empty one, is shown as locked ("Yes").
                        If TableRowUserInformation(1).Trim = "False" Then
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "No", True)
                        Else
                            SetGenericStringAttribute(lstOfClassUserAttributes, TableRowUserInformation(0), "Yes", True)
                        End If
                    Case "lockoutTime"
                        ' Unlike the other dates, lockoutTime is passed on without an IsDate
                        ' check, so empty or non-date text also reaches VerifyMostRecentDate.
                        VerifyMostRecentDate(lstOfClassUserAttributes, TableRowUserInformation(0), TableRowUserInformation(1), True)
                        ' 05/07/2017 PHASE II CHANGE END ====>
                        ' USER EXCHANGE BASED ATTRIBUTES STARTS HERE
                    Case "homeMDB"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' Keeps only the first RDN value of the distinguished name:
                            ' "CN=DB01,CN=Databases,…" becomes DB01. This takes the text from
                            ' index 3 up to the first comma, so the value must contain a comma.
                            Dim strDatabaseName As String = TableRowUserInformation(1).Substring(3, TableRowUserInformation(1).IndexOf(",") - 3)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDatabaseName, True)
                        End If
                    Case "mailNickname"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMailNickname As String = TableRowUserInformation(1)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailNickname, True)
                        End If
                    Case "deliverAndRedirect"
                        ' Only the text "True" is recorded; for any other value the attribute is
                        ' left out of the mail list entirely rather than being set to False.
                        If TableRowUserInformation(1).Trim = "True" Then
                            Dim strDeliverandRedirect As String = "True"
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDeliverandRedirect, True)
                        End If
                    Case "altRecipient"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strDeliverTo As String = TableRowUserInformation(1)
                            ' Reduces the forwarding target's distinguished name to the text
                            ' between its three-character prefix and the first comma, in the same
                            ' way as homeMDB.
                            strDeliverTo = strDeliverTo.Substring(3, strDeliverTo.IndexOf(",") - 3)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDeliverTo, True)
                        End If
                    Case "altRecipientBL"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strDeliverTo As String = TableRowUserInformation(1)
                            ' The back-link form is cut down exactly like altRecipient but is
                            ' recorded under its own name, altRecipientBL.
                            strDeliverTo = strDeliverTo.Substring(3, strDeliverTo.IndexOf(",") - 3)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDeliverTo, True)
                        End If
                    Case "submissionContLength"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMsgSize As String = TableRowUserInformation(1)
                            ' CLng requires numeric text. A non-numeric value throws, which skips
                            ' all remaining rows and the list view fill. FormatIntNumber then
                            ' produces the displayed text.
                            strMsgSize = FormatIntNumber(CLng(strMsgSize))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMsgSize, True)
                        End If
                    Case "delivContLength"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMsgSize As String = TableRowUserInformation(1)
                            ' Uses the same conversion as submissionContLength, recorded under
                            ' delivContLength.
                            strMsgSize = FormatIntNumber(CLng(strMsgSize))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMsgSize, True)
                        End If
                    Case "authOrig"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' A value containing ";" is treated as a list of distinguished names,
                            ' and each one is recorded through the cumulative setter under the
                            ' same attribute name.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    ' Takes the text between the three-character prefix and the
                                    ' next ";", then cuts it at its first comma. For example,
                                    ' "CN=A,OU=X;CN=B,OU=Y;" yields A and then B.
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    ' Drops the entry just handled along with its ";", so the loop
                                    ' condition looks at the next entry.
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                ' A single entry without ";" is cut from index 3 to its first
                                ' comma: "CN=A,OU=X" gives A.
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "authOrigBL"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' authOrigBL.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "unauthOrig"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' unauthOrig.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "unauthOrigBL"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' unauthOrigBL.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "dlMemSubmitPerms"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' dlMemSubmitPerms.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "dlMemRejectPerms"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' dlMemRejectPerms.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "publicDelegates"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' publicDelegates.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "publicDelegatesBL"
                        If TableRowUserInformation(1).Length > 0 Then
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""

                            ' Uses the same list parsing as authOrig; the names accumulate under
                            ' publicDelegatesBL.
                            If strAclSa.IndexOf(";") > 0 Then
                                Do While strAclSa.IndexOf(";") > 0
                                    strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(";") - 3)
                                    strGrantTrusteeAces = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(","))
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                                    strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                strGrantTrusteeAces = strAclSa.Substring(3, strAclSa.IndexOf(",") - 3)
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strGrantTrusteeAces, True)
                            End If
                        End If
                    Case "mDBStorageQuota"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' Each of the five quota-style sizes is converted with CLng and then
                            ' formatted by FormatIntNumber. A non-numeric value throws into the
                            ' Catch, and an empty value leaves the attribute unset.
                            Dim strMailBoxSize As String = FormatIntNumber(CLng(TableRowUserInformation(1)))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailBoxSize, True)
                        End If
                    Case "mDBOverQuotaLimit"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMailBoxSize As String = FormatIntNumber(CLng(TableRowUserInformation(1)))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailBoxSize, True)
                        End If
                    Case "mDBOverHardQuotaLimit"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMailBoxSize As String = FormatIntNumber(CLng(TableRowUserInformation(1)))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailBoxSize, True)
                        End If
                    Case "msExchDumpsterQuota"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMailBoxSize As String = FormatIntNumber(CLng(TableRowUserInformation(1)))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailBoxSize, True)
                        End If
                    Case "msExchDumpsterWarningQuota"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strMailBoxSize As String = FormatIntNumber(CLng(TableRowUserInformation(1)))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strMailBoxSize, True)
                        End If
                    Case "mDBUseDefaults"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strUseDatabaseQuotaDefaults As String = TableRowUserInformation(1)
                            ' Passed through as stored, with no interpretation, so the displayed
                            ' text is whatever the inventory recorded.
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strUseDatabaseQuotaDefaults, True)
                        End If
                    Case "msExchArchiveName"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strArchiveName1 As String = TableRowUserInformation(1)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strArchiveName1, True)
                        End If
                    Case "garbageCollPeriod"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The "/" operator yields a Double, and CType to Int64 rounds it to
                            ' the nearest whole number, with ties going to the even neighbour. For
                            ' example, 1209600 / 86400 = 14, and 129600 / 86400 = 1.5, which
                            ' becomes 2.
                            Dim strRetentionPeriod As String = FormatIntNumber(CType(CLng(TableRowUserInformation(1)) / 86400, Int64))
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strRetentionPeriod, True)
                        End If
                    Case "deletedItemFlags"
                        ' Starts as "Unknown" so that any trimmed value other than 0, 3 or 5 is
                        ' still recorded, with that text. An empty value records nothing at all.
                        Dim strRetainDeletedItems = "Unknown"

                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strDeletedItemFlags As String = TableRowUserInformation(1).Trim
                            If strDeletedItemFlags = "0" Then
                                strRetainDeletedItems = "Exchange Default"
                            End If
                            If strDeletedItemFlags = "3" Then
                                strRetainDeletedItems = "Retain Until Backup Or a Custom Period"
                            End If
                            If strDeletedItemFlags = "5" Then
                                strRetainDeletedItems = "Retain For a Custom Period"
                            End If
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strRetainDeletedItems, True)
                        End If
                    Case "msExchHideFromAddressLists"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The hide-from-address-lists value is recorded exactly as stored,
                            ' without being mapped to Yes or No.
                            Dim strHiddeFromAddressList As String = TableRowUserInformation(1)
                            SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strHiddeFromAddressList, True)
                        End If
                    Case "protocolSettings"
                        If TableRowUserInformation(1).Length > 0 Then
                            strTrustees = TableRowUserInformation(1)
                            strDistinguishedName = ""

                            ' Each ";"-separated entry has the form name§flag. The name before "§"
                            ' is recorded only when the single character right after "§" is "1".
                            ' For example, "A§1;B§0;" records A only.
                            If strTrustees.IndexOf(";") > 0 Then
                                Do While strTrustees.IndexOf(";") > 0
                                    strDistinguishedName = strTrustees.Substring(0, strTrustees.IndexOf(";"))
                                    strProtocolSettingName = strDistinguishedName.Substring(0, strDistinguishedName.IndexOf("§"))
                                    If strDistinguishedName.Substring(strDistinguishedName.IndexOf("§") + 1, 1) = "1" Then
                                        SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strProtocolSettingName, True)
                                    End If
                                    strTrustees = strTrustees.Substring(strTrustees.IndexOf(";") + 1)
                                Loop
                                ' Jumps straight to the next row. Because this is the last
                                ' statement reached in the branch, the effect is the same as
                                ' simply falling out of the Select Case.
                                Continue For
                            ElseIf strTrustees.Trim.Length > 0 Then
                                ' A single entry without ";" follows the same rule: "A§1" records
                                ' A, and "A§0" records nothing.
                                strProtocolSettingName = strTrustees.Substring(0, strTrustees.IndexOf("§"))
                                If strTrustees.Substring(strTrustees.IndexOf("§") + 1, 1) = "1" Then
                                    SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strProtocolSettingName, True)
                                End If
                            End If
                        End If
                    Case "msExchELCMailboxFlags"
                        ' 20/09/2017 PHASE II CHANGE START ====>
                        ' 11/12/2018 ADD FLAGS =============>
                        If TableRowUserInformation(1).Length > 0 Then
                            ' CInt needs numeric text, or it throws into the Catch. Each tested
                            ' bit is checked with a bitwise And, whose nonzero result counts as
                            ' True.
                            Dim intMsExchELCMailboxFlags As Integer = CInt(TableRowUserInformation(1))

                            ' Flags 2, 4, 8, 16, 32, 128, 256, 512, 1024 Meaning Flags Marked As True
                            ' =============== 14/08/2018 NEW FLAGS =============
                            If (intMsExchELCMailboxFlags And 2) Then
                                ' The suffix is the bit value written in hex: 2 becomes H2, 16
                                ' becomes H10, 32 becomes H20, and so on. A value of 6, for
                                ' example, records msExchELCMailboxFlagsH2 and
                                ' msExchELCMailboxFlagsH4, both as "True".
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H2", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 4) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H4", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 8) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H8", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 16) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H10", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 32) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H20", "True", True)
                            End If
                            ' Not Documented into Microsoft
                            If (intMsExchELCMailboxFlags And 128) Then
                                ' Bits 1 and 64 are not tested anywhere, so they never produce an
                                ' entry. Bits that are clear record nothing, rather than recording
                                ' "False".
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H80", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 256) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H100", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 512) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H200", "True", True)
                            End If
                            If (intMsExchELCMailboxFlags And 1024) Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0) & "H400", "True", True)
                            End If
                            ' ===================================================
                        End If
                    ' 09/01/2019 PHASE II CHANGE END ======>
                    Case "msExchLitigationHoldDate"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strTimeStampString As String = TableRowUserInformation(1)
                            ' The litigation hold date is handled like the account dates, but
                            ' recorded in the mail attribute list instead of the user list.
                            If IsDate(strTimeStampString) Then
                                VerifyMostRecentDate(lstOfClassUserMailAttributes, TableRowUserInformation(0), strTimeStampString, True)
                            End If
                        End If
                    Case "msExchLitigationHoldOwner"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strHoldOwner As String = TableRowUserInformation(1)
                            If strHoldOwner.Length > 0 Then
                                ' The inner length test repeats the outer one, so any non-empty
                                ' owner text is recorded as stored.
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strHoldOwner, True)
                            End If
                        End If
                    Case "proxyAddresses"
                        ' 29/01/2020 PROXY ADDRESSES SPECIAL SUBROUTINES START ===>
                        ' 20/08/2022 CHANGE START ====>
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The proxy address list is split into entries. Each entry is recorded
                            ' cumulatively, either under proxyAddressesPA when its prefix is
                            ' upper-case SMTP or under proxyAddressesSA for every other prefix.
                            strAclSa = TableRowUserInformation(1)
                            strGrantTrusteeAces = ""
                            Dim strSubPrimaryAclSa As String = ""
                            ' Attribute For Primary Email Addresses
                            Dim StrAttributeName As String = ""
                            Dim lngX400Position As Integer = 0
                            Dim lngLastSemiColumnPosition As Integer = 0
                            Dim intCounter As Integer = 0

                            If strAclSa.IndexOf(";") > 0 Then


                                ' Each pass consumes one entry from the front of strAclSa. The
                                ' loop stops once no ";" remains past position 0.
                                Do While strAclSa.IndexOf(";") > 0
                                    ' Searchs for the Position of X400 on a given string ==>> Where are several Addresses delimited by Semicolomns. 
                                    If strAclSa.Length >= 4 And strAclSa.Substring(0, 4).ToUpper = "X400" Then
                                        ' X400 CASE 
                                        lngX400Position = strAclSa.IndexOf(":", 5)
                                        ' An entry starting with X400 (in any letter case) can
                                        ' contain ";" inside it, so its end is found differently:
                                        ' take the next ":" from index 5 onward, then walk back to
                                        ' the last ";" before that colon.
                                        If lngX400Position > 0 Then
                                            lngLastSemiColumnPosition = 0
                                            ' At lngX400Position Finds The Character = ":"
                                            ' At lngLastSemiColumnPosition Finds The LocationID of the LAST Character = ";" OR 0

                                            For intCounter = lngX400Position - 1 To 0 Step -1
                                                ' For example, with "X400:c=X;p=Y;SMTP:p1;" the next
                                                ' colon after index 5 is at 17. Walking back from 16
                                                ' finds ";" at 12, so the X400 entry is
                                                ' "X400:c=X;p=Y" and "SMTP:p1;" is what remains.
                                                If strAclSa.Substring(intCounter, 1) = ";" Then
                                                    lngLastSemiColumnPosition = intCounter
                                                    Exit For
                                                End If
                                            Next

                                            ' If the backward walk found no ";" after index 0,
                                            ' intCounter ends at 0 or -1. The rest of the string
                                            ' is then taken as the final X400 entry.
                                            If intCounter > 0 Then
                                                strGrantTrusteeAces = strAclSa.Substring(0, lngLastSemiColumnPosition)
                                                strSubPrimaryAclSa = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(":"))
                                                strAclSa = strAclSa.Substring(lngLastSemiColumnPosition + 1)
                                            Else
                                                ' In this case the Proxy Address is X400, AND IT IS the LAST ELEMENT. 
                                                strGrantTrusteeAces = strAclSa
                                                ' The prefix is everything before the first ":",
                                                ' which for this branch is always "X400", so the
                                                ' entry is stored under the SA name.
                                                strSubPrimaryAclSa = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(":"))
                                                strAclSa = ""
                                            End If
                                        Else
                                            ' In this case the Proxy Address is X400, AND IT IS the LAST ELEMENT. 
                                            strGrantTrusteeAces = strAclSa
                                            ' When no later ":" exists, there is no following
                                            ' entry, so the whole remaining text is the final X400
                                            ' entry and strAclSa is emptied to end the loop.
                                            strSubPrimaryAclSa = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(":"))
                                            strAclSa = ""
                                        End If

                                        ' Both parts of the test must hold. Under the default
                                        ' binary string comparison, only an exact upper-case
                                        ' "SMTP" prefix gives PA, while a lower-case "smtp" prefix
                                        ' gives SA.
                                        If strSubPrimaryAclSa = "SMTP" And strSubPrimaryAclSa.ToUpper = "SMTP" Then
                                            StrAttributeName = TableRowUserInformation(0) & "PA"
                                        Else
                                            StrAttributeName = TableRowUserInformation(0) & "SA"
                                        End If

                                        ' Send Primary or Secondary Addresses With and without X400
                                        SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, StrAttributeName, strGrantTrusteeAces, True)
                                    Else
                                        ' NON X400 CASE
                                        ' Deal with Name Addresses NOT Starting with "X400"
                                        ' Gets the First Element on the String - This May A X400 element, a PO element or SMTP element. 
                                        strGrantTrusteeAces = strAclSa.Substring(0, strAclSa.IndexOf(";"))

                                        ' 16/04/2020 PHASE II CHANGE START ====>
                                        strSubPrimaryAclSa = strGrantTrusteeAces.Substring(0, strGrantTrusteeAces.IndexOf(":"))

                                        ' For a non-X400 entry the text runs up to the next ";",
                                        ' and its prefix is the text before the first ":". For
                                        ' example, "SMTP:p1" gives PA and "smtp:s1" gives SA.
                                        If strSubPrimaryAclSa = "SMTP" And strSubPrimaryAclSa.ToUpper = "SMTP" Then
                                            StrAttributeName = TableRowUserInformation(0) & "PA"
                                        Else
                                            StrAttributeName = TableRowUserInformation(0) & "SA"
                                        End If

                                        ' 16/04/2020 PHASE II CHANGE START ====>
                                        SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, StrAttributeName, strGrantTrusteeAces, True)
                                        ' Drops the entry and its ";", so the next pass starts at
                                        ' the following address.
                                        strAclSa = strAclSa.Substring(strAclSa.IndexOf(";") + 1)
                                    End If
                                Loop
                            ElseIf strAclSa.Trim.Length > 0 Then
                                ' ==========================================================================================
                                ' 29/06/2022 CHANGE START ====>
                                ' ==========================================================================================
                                strSubPrimaryAclSa = strAclSa.Substring(0, strAclSa.IndexOf(":"))

                                ' A single address without ";" is classified by the same prefix
                                ' rule and then recorded whole, prefix included.
                                If strSubPrimaryAclSa = "SMTP" And strSubPrimaryAclSa.ToUpper = "SMTP" Then
                                    StrAttributeName = TableRowUserInformation(0) & "PA"
                                Else
                                    StrAttributeName = TableRowUserInformation(0) & "SA"
                                End If
                                ' ==========================================================================================
                                ' 29/06/2022 CHANGE END ====>
                                ' ==========================================================================================

                                ' 16/04/2020 PHASE II CHANGE START ====>
                                ' ==========================================================================================
                                ' 29/06/2022 CHANGE START ====>
                                ' ==========================================================================================
                                SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, StrAttributeName, strAclSa, True)
                                ' ==========================================================================================
                                ' 29/06/2022 CHANGE END ====>
                                ' ==========================================================================================
                            End If
                            ' 20/08/2022 CHANGE START ====>
                        End If
                    ' 29/01/2020 PROXY ADDRESSES SPECIAL SUBROUTINES END ======>
                    Case "msExchHomeServerName"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strHomeServerName As String = TableRowUserInformation(1)
                            Dim strHomeServerName1 As String = ""

                            If strHomeServerName.Length > 0 Then
                                ' FIND IF THERE ARE SEVERAL HOME SERVER NAME ATTRIBUTES
                                If strHomeServerName.IndexOf(";") > 0 Then
                                    Do While strHomeServerName.IndexOf(";") > 0
                                        ' For each ";" found, this scans backwards from it to the
                                        ' nearest "=" and takes the text in between. For example,
                                        ' "/o=X/cn=S1;" yields S1, and each name found is recorded
                                        ' cumulatively.
                                        Dim intStart As Integer = strHomeServerName.IndexOf(";")
                                        Dim intStop As Integer = intStart
                                        Dim chrFound As String = strHomeServerName.Substring(intStop, 1)

                                        ' The scan stops at index 0. If no "=" exists after index
                                        ' 0, intStop ends at 0 and the entry is skipped by the
                                        ' check below.
                                        Do While chrFound <> "=" And intStop > 0
                                            intStop = intStop - 1
                                            chrFound = strHomeServerName.Substring(intStop, 1)
                                        Loop

                                        If intStop > 0 Then
                                            ' The length intStart - intStop - 1 excludes both the
                                            ' "=" and the ";". In the example, the ";" is at 10
                                            ' and the "=" at 7, so Substring(8, 2) gives S1.
                                            strHomeServerName1 = strHomeServerName.Substring(intStop + 1, intStart - intStop - 1)
                                            SetGenericStringAttributeCumulative(lstOfClassUserMailAttributes, TableRowUserInformation(0), strHomeServerName1, True)
                                        End If
                                        ' Moves past the ";" just used, so the next pass finds the
                                        ' following server name, if there is one.
                                        strHomeServerName = strHomeServerName.Substring(intStart + 1)
                                        ' 29/04/2017 PHASE II CHANGE END ====>
                                    Loop
                                Else
                                    ' JUST ONE(1) HOME SERVER NAME ATTRIBUTE
                                    Dim intStop As Integer = strHomeServerName.Length - 1
                                    ' For the single-value case, the scan starts at the last
                                    ' character, since there is no ";" to stop at.
                                    Dim intStart As Integer = intStop
                                    Dim chrFound As String = strHomeServerName.Substring(intStop, 1)

                                    Do While chrFound <> "=" And intStop > 0
                                        intStop = intStop - 1
                                        chrFound = strHomeServerName.Substring(intStop, 1)
                                    Loop

                                    If intStop > 0 Then
                                        ' Here the length intStart - intStop runs to the end of
                                        ' the string: for "/o=X/cn=S1", the "=" is at 7 and the
                                        ' last index is 9, so Substring(8, 2) gives S1, recorded
                                        ' with the non-cumulative setter.
                                        strHomeServerName1 = strHomeServerName.Substring(intStop + 1, intStart - intStop)
                                        SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strHomeServerName1, True)
                                    End If
                                End If
                            End If
                        End If
                    Case "msExchArchiveGUID"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' Only remembered here; a non-empty value is what allows the archive
                            ' block after the loop to record anything at all.
                            strArchiveDatabaseLink = TableRowUserInformation(1)
                            ' 21/02/2017 CHANGE START ====>
                        End If
                    Case "msExchArchiveDatabaseLink"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The raw distinguished name is kept until after the loop, where it is
                            ' cut down to its first RDN value.
                            strArchiveName = TableRowUserInformation(1)
                        End If

                    Case "msExchArchiveQuota"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' Both archive quota texts are kept raw here; they are converted to
                            ' numbers only after the loop.
                            strArchiveQuota = TableRowUserInformation(1)
                        End If
                    Case "msExchArchiveWarnQuota"
                        If TableRowUserInformation(1).Length > 0 Then
                            strArchiveWarnQuota = TableRowUserInformation(1)
                        End If
                    Case "msExchRecipientDisplayType"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The numeric code is converted with CType to Int64, so non-numeric
                            ' text throws, and is then turned into text by the lookup function. An
                            ' empty description leaves the attribute unset.
                            Dim strDescription As String = GetExchangeRecipientDisplayType(CType(TableRowUserInformation(1), Int64))
                            If strDescription.Length > 0 Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDescription, True)
                            End If
                        End If
                    Case "msExchRecipientTypeDetails"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strDescription As String = GetExchangeRecipientTypeDetails(CType(TableRowUserInformation(1), Int64))
                            If strDescription.Length > 0 Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDescription, True)
                            End If
                        End If
                    Case "msExchRemoteRecipientType"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strDescription As String = GetExchangeRemoteRecipientType(CType(TableRowUserInformation(1), Int64))
                            If strDescription.Length > 0 Then
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strDescription, True)
                            End If
                        End If
                    Case "msExchUserAccountControl"
                        If TableRowUserInformation(1).Length > 0 Then
                            ' The raw text is compared without trimming: only exactly "0" (shown
                            ' as Yes) and exactly "2" (shown as No) record anything, and every
                            ' other value is ignored.
                            Select Case TableRowUserInformation(1)
                                Case "0"
                                    SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), "Yes", True)
                                Case "2"
                                    SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), "No", True)
                            End Select
                        End If
                    Case "msExchUserCulture"
                        ' 09/01/2019 SPECIAL PROCEDURE BY MISTAKE - CHANGE BECAUSE OF NORMAL CONSISTENCY. 
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strUserCulture As String = TableRowUserInformation(1)
                            If strUserCulture.Length > 0 Then
                                ' The culture text is recorded exactly as stored.
                                SetGenericStringAttribute(lstOfClassUserMailAttributes, TableRowUserInformation(0), strUserCulture, True)
                            End If
                        End If
                    Case "msExchWhenMailboxCreated"
                        If TableRowUserInformation(1).Length > 0 Then
                            Dim strTimeStampString As String = TableRowUserInformation(1)
                            If IsDate(strTimeStampString) Then
                                ' The mailbox creation time goes through the same IsDate gate as
                                ' the other timestamps and is recorded in the mail attribute list.
                                VerifyMostRecentDate(lstOfClassUserMailAttributes, TableRowUserInformation(0), strTimeStampString, True)
                            End If
                        End If
                End Select
            Next

            ' msExchArchiveName
            If strArchiveDatabaseLink.Length > 0 Then
                ' Nothing about the archive is recorded unless a non-empty msExchArchiveGUID row
                ' was seen, even if the archive quota or link rows were present.
                If strArchiveName.Length > 0 Then
                    ' Reduces the stored distinguished name to the text between "CN=" and the
                    ' first comma, for example "CN=ADB1,CN=…" becomes ADB1, and records it under
                    ' msExchArchiveDatabaseLink.
                    strArchiveName = strArchiveName.Substring(3, strArchiveName.IndexOf(",") - 3)
                    SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveDatabaseLink", strArchiveName, True)
                End If

                If strArchiveDisplayName.Length > 0 Then
                    SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveName", strArchiveDisplayName, True)
                End If

                ' A blank archive quota is shown as "Unlimited". A non-blank one must be numeric
                ' for CLng, otherwise the Catch is reached and the list views are not filled.
                If strArchiveQuota.Trim.Length > 0 Then
                    strArchiveQuota = FormatIntNumber(CLng(strArchiveQuota))
                    If strArchiveQuota.Length > 0 Then
                        SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveQuota", strArchiveQuota, True)
                    End If
                Else
                    ' 04/02/2016
                    SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveQuota", "Unlimited", True)
                End If

                ' The warning quota follows the same rule: blank becomes "Unlimited", and numeric
                ' text is formatted by FormatIntNumber.
                If strArchiveWarnQuota.Trim.Length > 0 Then
                    strArchiveWarnQuota = FormatIntNumber(CLng(strArchiveWarnQuota))
                    If strArchiveWarnQuota.Length > 0 Then
                        SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveWarnQuota", strArchiveWarnQuota, True)
                    End If
                Else
                    ' 04/02/2016
                    SetGenericStringAttribute(lstOfClassUserMailAttributes, "msExchArchiveWarnQuota", "Unlimited", True)
                End If
            End If

            ' The list views are filled only after every row and the archive block have been
            ' processed, so they reflect all the attributes gathered above.
            PutUserAttibutesInListView()
            PutUserMailAttibutesInListView()
            PutGroupsThatUserBelongsInListView()

        Catch ex As Exception
            ' Any exception from the parsing above, such as a Substring or IndexOf mismatch, a
            ' failed CLng or CInt, or an undecodable photo, is logged under this method's name.
            ' The remaining rows and the three list view fills are then skipped.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
