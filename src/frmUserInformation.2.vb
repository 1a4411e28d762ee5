Imports System.ComponentModel
Imports System.DirectoryServices
Imports System.Runtime.CompilerServices
Imports System.Threading

Partial Public Class frmUserInformation
    Inherits System.Windows.Forms.Form

    'DECLARATIONS
    'Declare the thread through which this form will execute.

    ''' <summary>
    ''' Runs once when the form first loads. The order matters: the attribute catalogue is filled
    ''' first, then the domain check sets the caption, then the two data steps run, and the layout
    ''' is adjusted last. An exception in any step skips every step after it, including the resize,
    ''' but the form still opens.
    ''' </summary>
    Private Sub frmUserInformation_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' SetAttributeCharacteristics catches and logs its own errors, so a failure there does
            ' not stop the steps below. It can, however, leave the catalogue only partly filled.
            Call SetAttributeCharacteristics()

            'Check if the computer is connected to Active Directory domain.
            PublicVariables.boolComputerIsConnectedToADomain = NetworkFunctions.IsComputerConnectedToADomain()

            'Set the form caption according to the computer connection to AD domain.
            If PublicVariables.boolComputerIsConnectedToADomain Then
                ' The caption shows the result of the check made at load time only. It is not
                ' refreshed if the domain connection changes while the form is open.
                Me.Text = "User Information (Connected to a Domain)"
            Else
                ' The shared flag was just overwritten by this form's check, so other code reading
                ' PublicVariables.boolComputerIsConnectedToADomain now sees this result too.
                Me.Text = "User Information (Disconnected from a Domain)"
            End If

            'Get the presently selected inventory domain name from the public variable.
            strPresentInventoryDomainName = PublicVariables.strSelectedInventoryDomain

            'Step 1: Get the direct group membership through the inventory data.
            Call GetGroupInformationFromInventory()

            'Step 2: Get the user information through the actual AD data.
            Call GetUserInformation()

            'Adjust the form controls according to the form size.
            Call AdjustFormControlsSize()
        Catch ex As Exception
            ' GetCurrentMethod is called inside this handler, so the log records this handler's
            ' name rather than the name of the step that failed. The exception is not rethrown, so
            ' Load ends normally.
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Runs after the form has closed. It stops the background work listed in lstThreads and drops
    ''' the inventory data. Threads that were never added to lstThreads are not touched here.
    ''' </summary>
    Private Sub frmUserInformation_Closed(sender As Object, e As EventArgs) Handles Me.Closed
        ' ToList iterates over a snapshot, so removing items from lstThreads inside the loop does
        ' not invalidate the enumeration. The loop reuses the public field thrExecutionThread as
        ' its variable, so after the loop that field holds the last thread visited, not the one
        ' stored before. Only a state exactly equal to Stopped skips the Abort. Any other state
        ' value, including one that has Stopped combined with other flags, goes through Abort and
        ' is then removed. If Abort throws, the loop ends at the catch, and the threads not yet
        ' visited stay in the list.
        Try
            'Abort any executing thread.
            For Each thrExecutionThread In lstThreads.ToList

                'Check if the thread is still running.
                If thrExecutionThread.ThreadState = ThreadState.Stopped Then Call lstThreads.Remove(thrExecutionThread) : Continue For

                'Abort thread.
                Call thrExecutionThread.Abort()

                'Remove the thread from the collection of threads.
                Call lstThreads.Remove(thrExecutionThread)
            Next

            'Release the inventory information.
            lstInventoryInfo = Nothing
        Catch ex As Exception
            ' The error is logged under this handler's name and not rethrown. Closing goes ahead
            ' even if some threads were not aborted or lstInventoryInfo was not released.
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Public Sub SetAttributeCharacteristics()
        ' An exception here stops the additions at that point. Entries added before it stay in the
        ' list, and later entries are missing.
        Try
            'Define the object that will hold the attribute characteristics.
            Dim objAttributeCharacteristics As ClassAttributeCharacteristics

            'Define and configure the attribute "EnabledAccount".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "EnabledAccount",
                                                                                  .AttributeDescription = "Account Enabled",
                                                                                  .PresentationOrder = 1}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            'Define and configure the attribute "AccountLocked".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "AccountLocked",
                                                                                  .AttributeDescription = "Account Locked",
                                                                                  .PresentationOrder = 2}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            'Define and configure the attribute "lockoutTime".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "lockoutTime",
                                                                                  .AttributeDescription = "Lockout Time",
                                                                                  .PresentationOrder = 3}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            'Define and configure the attribute "adminCount".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "adminCount",
                                                                                  .AttributeDescription = "Members of Protected Group",
                                                                                  .PresentationOrder = 4}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "accountExpires".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "accountExpires",
                                                                                  .AttributeDescription = "Expiration Date",
                                                                                  .PresentationOrder = 5}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "description".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "description",
                                                                                  .AttributeDescription = "Description",
                                                                                  .PresentationOrder = 6}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "passwordRequired".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "PasswordRequired",
                                                                                  .AttributeDescription = "Password Required",
                                                                                  .PresentationOrder = 7}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "UserCanChangePassword".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "UserCanChangePassword",
                                                                                  .AttributeDescription = "User Can Change Password",
                                                                                  .PresentationOrder = 8}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "pwdLastSet".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "pwdLastSet",
                                                                                  .AttributeDescription = "Password Last Set",
                                                                                  .PresentationOrder = 9}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "passwordExpires".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "PasswordExpires",
                                                                                  .AttributeDescription = "Password Expires",
                                                                                  .PresentationOrder = 10}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "passwordExpirationDate".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "passwordExpirationDate",
                                                                                  .AttributeDescription = "Password Expiration Date",
                                                                                  .PresentationOrder = 11}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "badPasswordTime".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "badPasswordTime",
                                                                                  .AttributeDescription = "Bad Password Time",
                                                                                  .PresentationOrder = 12}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "badPwdCount".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "badPwdCount",
                                                                                  .AttributeDescription = "Bad Password Count",
                                                                                  .PresentationOrder = 13}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "lastLogon".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "lastLogon",
                                                                                  .AttributeDescription = "Last Logon",
                                                                                  .PresentationOrder = 14}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "logonHours".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "logonHours",
                                                                                  .AttributeDescription = "Logon Hours",
                                                                                  .PresentationOrder = 15}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "logonCount".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "logonCount",
                                                                                  .AttributeDescription = "Logon Count",
                                                                                  .PresentationOrder = 16}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "whenChanged".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "whenChanged",
                                                                                  .AttributeDescription = "Changed",
                                                                                  .PresentationOrder = 17}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "whenCreated".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "whenCreated",
                                                                                  .AttributeDescription = "Created",
                                                                                  .PresentationOrder = 18}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "mailNickname".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "mailNickname",
                                                                                  .AttributeDescription = "Mailbox Alias",
                                                                                  .PresentationOrder = 101}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchUserAccountControl".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchUserAccountControl",
                                                                                  .AttributeDescription = "Mailbox Enabled",
                                                                                  .PresentationOrder = 102}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchUserCulture".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchUserCulture",
                                                                                  .AttributeDescription = "Language Preference",
                                                                                  .PresentationOrder = 103}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "deliverAndRedirect".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "deliverAndRedirect",
                                                                                  .AttributeDescription = "Deliver To The Mailbox And Redirect",
                                                                                  .PresentationOrder = 104}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "altRecipient".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "altRecipient",
                                                                                  .AttributeDescription = "Redirect Messages To",
                                                                                  .PresentationOrder = 105}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "altRecipientBL".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "altRecipientBL",
                                                                                  .AttributeDescription = "Receive Redirected Messages From",
                                                                                  .PresentationOrder = 105}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "authOrig".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "authOrig",
                                                                                  .AttributeDescription = "Accept Messages Only From",
                                                                                  .PresentationOrder = 106}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "authOrigBL".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "authOrigBL",
                                                                                  .AttributeDescription = "Can Send Mail To",
                                                                                  .PresentationOrder = 107}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "unauthOrig".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "unauthOrig",
                                                                                  .AttributeDescription = "Reject Messages From",
                                                                                  .PresentationOrder = 108}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "unauthOrigBL".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "unauthOrigBL",
                                                                                  .AttributeDescription = "Cannot Send Mail To",
                                                                                  .PresentationOrder = 109}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "dlMemSubmitPerms".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "dlMemSubmitPerms",
                                                                                  .AttributeDescription = "Distribution List (DL) Whose Members May Send To This Recipient",
                                                                                  .PresentationOrder = 110}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "dlMemRejectPerms".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "dlMemRejectPerms",
                                                                                  .AttributeDescription = "Distribution List (DL) Whose Members May NOT Send To This Recipient",
                                                                                  .PresentationOrder = 111}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "publicDelegates".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "publicDelegates",
                                                                                  .AttributeDescription = "User With Permission To Send On Behalf",
                                                                                  .PresentationOrder = 112}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "publicDelegatesBL".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "publicDelegatesBL",
                                                                                  .AttributeDescription = "Can Send On Behalf Of",
                                                                                  .PresentationOrder = 113}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchHideFromAddressLists".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchHideFromAddressLists",
                                                                                  .AttributeDescription = "Hide From Exchange Address list",
                                                                                  .PresentationOrder = 114}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "submissionContLength".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "submissionContLength",
                                                                                  .AttributeDescription = "Maximum Submited Message Size (KB)",
                                                                                  .PresentationOrder = 115}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "delivContLength".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "delivContLength",
                                                                                  .AttributeDescription = "Maximum Receive Message Size (KB)",
                                                                                  .PresentationOrder = 116}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchRecipientDisplayType".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchRecipientDisplayType",
                                                                                  .AttributeDescription = "Recipient Display Type",
                                                                                  .PresentationOrder = 117}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchRecipientTypeDetails".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchRecipientTypeDetails",
                                                                                  .AttributeDescription = "Recipient Type Details",
                                                                                  .PresentationOrder = 118}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchRemoteRecipientType".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchRemoteRecipientType",
                                                                                  .AttributeDescription = "Remote Recipient Type",
                                                                                  .PresentationOrder = 119}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "homeMDB".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "homeMDB",
                                                                                  .AttributeDescription = "Mailbox Database",
                                                                                  .PresentationOrder = 201}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "mDBStorageQuota".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "mDBStorageQuota",
                                                                                  .AttributeDescription = "Issue Warning (KB)",
                                                                                  .PresentationOrder = 202}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "mDBOverQuotaLimit".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "mDBOverQuotaLimit",
                                                                                  .AttributeDescription = "Prohibit Send (KB)",
                                                                                  .PresentationOrder = 203}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "mDBOverHardQuotaLimit".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "mDBOverHardQuotaLimit",
                                                                                  .AttributeDescription = "Prohibit Send + Receive (KB)",
                                                                                  .PresentationOrder = 204}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchDumpsterQuota".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchDumpsterQuota",
                                                                                  .AttributeDescription = "Dumpster Quota (KB)",
                                                                                  .PresentationOrder = 205}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchDumpsterWarningQuota".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchDumpsterWarningQuota",
                                                                                  .AttributeDescription = "Dumpster Warning Quota (KB)",
                                                                                  .PresentationOrder = 206}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "mDBUseDefaults".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "mDBUseDefaults",
                                                                                  .AttributeDescription = "Use Default Quota Limits",
                                                                                  .PresentationOrder = 207}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "garbageCollPeriod".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "garbageCollPeriod",
                                                                                  .AttributeDescription = "Keep Deleted Items For (Days)",
                                                                                  .PresentationOrder = 301}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "deletedItemFlags".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "deletedItemFlags",
                                                                                  .AttributeDescription = "Deleted Items Retain Period",
                                                                                  .PresentationOrder = 302}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchLitigationHoldDate".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchLitigationHoldDate",
                                                                                  .AttributeDescription = "Legal Hold Enabled Since",
                                                                                  .PresentationOrder = 303}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchLitigationHoldOwner".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchLitigationHoldOwner",
                                                                                  .AttributeDescription = "Legal Hold Enabled By",
                                                                                  .PresentationOrder = 304}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchArchiveName".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchArchiveName",
                                                                                  .AttributeDescription = "Archive Name",
                                                                                  .PresentationOrder = 401}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchArchiveGUID".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchArchiveGUID",
                                                                                  .AttributeDescription = "Archive GUID",
                                                                                  .PresentationOrder = 402}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchArchiveDatabaseLink".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchArchiveDatabaseLink",
                                                                                  .AttributeDescription = "Archive Database",
                                                                                  .PresentationOrder = 403}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchArchiveQuota".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchArchiveQuota",
                                                                                  .AttributeDescription = "Archive Quota (KB)",
                                                                                  .PresentationOrder = 404}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchArchiveWarnQuota".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchArchiveWarnQuota",
                                                                                  .AttributeDescription = "Archive Warning Quota (KB)",
                                                                                  .PresentationOrder = 405}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "protocolSettings".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "protocolSettings",
                                                                                  .AttributeDescription = "Enabled Protocols",
                                                                                  .PresentationOrder = 501}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "proxyAddresses".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "proxyAddresses",
                                                                                  .AttributeDescription = "Proxy Address",
                                                                                  .PresentationOrder = 510}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "proxyAddressesPA".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "proxyAddressesPA",
                                                                                  .AttributeDescription = "Proxy Address (Primary Mail Alias)",
                                                                                  .PresentationOrder = 511}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "proxyAddressesSA".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "proxyAddressesSA",
                                                                                  .AttributeDescription = "Proxy Address (Secondary Mail Alias)",
                                                                                  .PresentationOrder = 512}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlags".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlags",
                                                                                  .AttributeDescription = "Mailbox Flags",
                                                                                  .PresentationOrder = 520}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH2".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH2",
                                                                                  .AttributeDescription = "Email Lifecycle Control",
                                                                                  .PresentationOrder = 521}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH4".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH4",
                                                                                  .AttributeDescription = "Calendar Logging Disabled",
                                                                                  .PresentationOrder = 522}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH8".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH8",
                                                                                  .AttributeDescription = "Litigation Hold Enabled",
                                                                                  .PresentationOrder = 523}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH10".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH10",
                                                                                  .AttributeDescription = "Single Item Recovery",
                                                                                  .PresentationOrder = 524}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH20".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH20",
                                                                                  .AttributeDescription = "Valid Archive Database",
                                                                                  .PresentationOrder = 525}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH80".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH80",
                                                                                  .AttributeDescription = "Use Default Retention Policy",
                                                                                  .PresentationOrder = 526}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH100".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH100",
                                                                                  .AttributeDescription = "Message Deduplication Enabled",
                                                                                  .PresentationOrder = 527}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH200".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH200",
                                                                                  .AttributeDescription = "Email Lifecycle Control Processing Disabled",
                                                                                  .PresentationOrder = 528}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchELCMailboxFlagsH400".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchELCMailboxFlagsH400",
                                                                                  .AttributeDescription = "Compliance Tag Hold",
                                                                                  .PresentationOrder = 529}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchHomeServerName".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchHomeServerName",
                                                                                  .AttributeDescription = "Server Name",
                                                                                  .PresentationOrder = 530}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)

            ' Define and configure the attribute "msExchWhenMailboxCreated".
            objAttributeCharacteristics = New ClassAttributeCharacteristics With {.Attribute = "msExchWhenMailboxCreated",
                                                                                  .AttributeDescription = "Created",
                                                                                  .PresentationOrder = 531}

            'Add the configured attribute to the collection of attributes.
            Call lstAttributeCharacteristics.Add(objAttributeCharacteristics)
        Catch ex As Exception
            ' The error is logged and not rethrown, so Load carries on with whatever part of the
            ' catalogue was built.
            Call InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
