' Holds the program-wide state and plain data shapes for an Active Directory inventory and risk
' assessment. This covers the target forest, domain and domain controller, LDAP bindings, object
' counters, threading and cancel flags, license and app-user state, tree-view toggle strings and
' one shared SQLite connection. Being a Module, every field is shared and can be reached from any
' code in the project without qualification, so values from one run persist until something resets
' them. The nested classes carry no logic except the node sorter at the end. They group attributes
' read for users, computers, groups, OUs, Exchange devices and domain settings, and they bucket
' those objects into test results that pair a count and risk level with a description, a report
' link and often the list of matching objects.
Imports System.Threading
Imports System.Security.Cryptography
Imports Microsoft.VisualBasic.CallType
Imports System.DirectoryServices
Imports System.IO
Imports System.Globalization
Imports Microsoft.Data.Sqlite
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.Principal
Imports Microsoft.Win32
Imports Standard.Licensing
Imports SpreadsheetLight
Imports DocumentFormat.OpenXml.Drawing.Charts
Imports DocumentFormat.OpenXml.Wordprocessing
Imports DocumentFormat.OpenXml.Drawing.Diagrams

Public Module PublicVariables
    ''' <summary>
    ''' Plain Thread references. A Thread object can be started only once, so each new run needs a
    ''' fresh Thread assigned here rather than a restart of the old one.
    ''' </summary>
    Public thrExecutionThread As Threading.Thread
    Public thrMainThread As Threading.Thread
    ''' <summary>
    ''' A Date that was never assigned holds Date.MinValue, so an elapsed time taken from it before
    ''' assignment spans from year one instead of covering the run.
    ''' </summary>
    Public dtIniExecProc As Date

    Public strAppPath As String
    Public strDBPath As String
    Public strReportPath As String
    ''' <summary>
    ''' Declared without New, so it is Nothing until assigned, and calling Add on it first throws
    ''' NullReferenceException.
    ''' </summary>
    Public lstDomainGroupInformationSelectedItems As List(Of List(Of String))
    Public strReportToProduce As String

    ''' <summary>
    ''' Forest is IDisposable, and the instance kept here is shared, so whichever code replaces it
    ''' owns disposing the one it drops.
    ''' </summary>
    Public objForestToinventory As Forest
    Public strForestName As String
    Public lngIDForest As Long
    Public strDomainToInventory As String
    Public strLoggedUser As String

    Public strUserLDAPToInventory As String
    Public strPasswdUserLDAPToInventory As String
    ''' <summary>
    ''' Declared Integer despite its lng prefix, so its range is Int32. With VB's default overflow
    ''' checking, assigning a Long above Int32.MaxValue throws OverflowException.
    ''' </summary>
    Public lngDCIterationNumber As Integer
    Public strDomainController As String
    Public lngIDDomainController As Long
    ''' <summary>
    ''' Constructing a DirectoryEntry does not contact the server. A bad path or credential surfaces
    ''' only at the first property read, bind or search. The three entries are IDisposable and
    ''' shared, so replacing one without disposing the old keeps its binding open.
    ''' </summary>
    Public RootAD As DirectoryEntry
    Public RootDSE As DirectoryEntry
    Public RootSchema As DirectoryEntry
    Public srtDefaultNamingContext As String
    Public strSchemaNamingContext As String
    Public lngNumObjAD As Long
    Public lngNumObjDCAD As Long
    Public lngTimeZoneBias As Long
    ''' <summary>
    ''' Declared without New, unlike clNumberOfADObjects, so it stays Nothing until an inventory
    ''' assigns one, and reading a counter through it before then throws NullReferenceException.
    ''' </summary>
    Public clPresentInventoryStats As ClassInventoryStats
    Public lngIDInventory As Long
    Public strSelectedInventoryDomain As String
    Public strSelectedInventoryDate As String
    Public strSelectedTestResultUserGUID As String

    ''' <summary>
    ''' Together these give report progress as a fraction: 2 generated of 8 gives 2 / 8 = 0.25. With
    ''' a total of 0, VB's / returns NaN for 0 / 0 and Infinity otherwise, while \ throws
    ''' DivideByZeroException.
    ''' </summary>
    Public intTotalNumberOfReports As Integer
    Public intNumberOfReportsGenerated As Integer

    ''' <summary>
    ''' Defaults to 3 on a risk scale whose levels run from 0 to 5, as the per-level show/hide
    ''' fields below show. As a plain field, any code can change it at run time.
    ''' </summary>
    Public IntMinimumRiskLevelToPresentInReport As Integer = 3

    ''' <summary>
    ''' Starts as an empty string rather than Nothing, so .Length and .Trim can be called on it
    ''' without a null check.
    ''' </summary>
    Public strExecutionStatus As String = ""
    ''' <summary>
    ''' These fixed labels are held as ordinary writable fields rather than constants, so code that
    ''' compares against them sees any reassignment.
    ''' </summary>
    Public strFunction As String = "Function"
    Public strProcedure As String = "Procedure"
    ''' <summary>
    ''' GetApplicationOperatingMode gives 0 Standard, 1 Trial or this FREE mode.
    ''' </summary>
    Public intAppMode_FREE As Integer = 2
    ''' <summary>
    ''' The mode read at start; the inventory's Trial limit depends on it.
    ''' </summary>
    Public intApplicationOperatingMode As Integer = 2

    Public strPublicLicenseKey As String = "MFkwEwMFCxFIxv2JCXQENjEFbq4MGGcNGfIGM/yMCO1sBHbdqzfIYeNWzPx3NT7+S/xjGh2IzZIVuf56l3II+/l9VS8ynynUL+MgGdmhHRKn5yeq+hbav9GZxS=="

    ''' <summary>
    ''' Created eagerly, so its flags read False and its texts empty before any license check has
    ''' filled them.
    ''' </summary>
    Public clLicenseInformation As New ClassLicenseInformation
    ''' <summary>
    ''' The Trial object cap of 30. Being writable, it takes effect at whatever value it holds when
    ''' it is read.
    ''' </summary>
    Public intMaxTrialObjects As Integer = 30

    ''' <summary>
    ''' Created eagerly, so its counters can be read as zero before any inventory has run.
    ''' </summary>
    Public clNumberOfADObjects As New ClassNumberOfADObjects
    ''' <summary>
    ''' Defines the mode that is being used by the application.
    ''' 1 - Auto Assessment and Audit
    ''' 2 - Manul Assessment and Audit
    ''' </summary>
    Public intOperatingMode As Integer = 1
    ''' <summary>
    ''' Both cultures are built with useUserOverride set to False, so changes to the machine's
    ''' regional settings do not alter these formats. en-US uses a period and pt-PT a comma as the
    ''' decimal separator, so 0.5 prints as 0.5 and 0,5 respectively.
    ''' </summary>
    Public ReadOnly nfiENUSNumberFormatInfo As NumberFormatInfo = New CultureInfo("en-US", False).NumberFormat
    Public ReadOnly nfiPTPTNumberFormatInfo As NumberFormatInfo = New CultureInfo("pt-PT", False).NumberFormat
    ''' <summary>
    ''' Refers to the same object as nfiPTPTNumberFormatInfo, not a copy, so default output uses
    ''' pt-PT separators. Assigning nfiENUSNumberFormatInfo switches every later format call that
    ''' reads this field. A CultureInfo built by its constructor is writable, so setting a property
    ''' through this reference also changes the object behind the ReadOnly field.
    ''' </summary>
    Public nfiNumberFormatInfoToAply As NumberFormatInfo = nfiPTPTNumberFormatInfo
    ''' <summary>
    ''' Each current flag has a PreviousState twin, and comparing the two detects a transition.
    ''' Because all four start False, a first reading of True counts as a change, while a first
    ''' reading of False counts as no change.
    ''' </summary>
    Public boolComputerIsConnectedToANetwork As Boolean = False
    Public boolComputerIsConnectedToANetworkPreviousState As Boolean = False
    Public boolComputerIsConnectedToADomain As Boolean = False
    Public boolComputerIsConnectedToADomainPreviousState As Boolean = False
    Public strSelectedFunction As String = ""
    ''' <summary>
    ''' Constructed with no connection string, so ConnectionString must be set before Open. This
    ''' single connection object is shared by every caller in the process, so commands issued from
    ''' several threads all go through it.
    ''' </summary>
    Public sqlDBConnection As New SqliteConnection

    Public boolUseThreading As Boolean = True
    ''' <summary>
    ''' List(Of Thread) is not synchronized, so adding to it from more than one thread at once needs
    ''' an outside lock. A finished thread stays in the list until someone removes it.
    ''' </summary>
    Public lstThreads As New List(Of Thread)
    Public intDefaultNumberOfThreads As Integer = 20

    ''' <summary>
    ''' These flags are shared between the thread doing the work and the UI thread. Cancellation is
    ''' cooperative: setting boolInventoryExecutionCanceled stops nothing by itself until code that
    ''' reads it acts on it.
    ''' </summary>
    Public boolMainThreadInExecution As Boolean = False
    Public boolInventoryExecutionCanceled As Boolean = False
    Public strMainThreadError As String = ""

    ''' <summary>
    ''' Domains and domain controllers are kept in separate lists from their IDs. Where code relies
    ''' on the same position in a name list and its ID list, every Add or Remove must be made on
    ''' both so the positions stay in step.
    ''' </summary>
    Public lstDomainToInventory As New List(Of Domain)
    Public lstDomainIDToInventory As New List(Of Long)
    Public lstOfDomainControllers As New List(Of String)
    Public lstOfIDDomainController As New List(Of Long)
    ''' <summary>
    ''' Looking a name up here with IndexOf is a linear scan that returns -1 when the name is
    ''' missing, so a position taken from it must be checked before it is used as an index.
    ''' </summary>
    Public lstLdapDisplayNamePosisition As New List(Of String)
    Public lstSchemaAttributes As New List(Of List(Of String))
    ''' <summary>
    ''' Held in seconds, so a 30-minute lockout is stored as 1800.
    ''' </summary>
    Public lngDomainLockoutDurationInSeconds As Long = 0

    Public lstTVObjects As New List(Of List(Of String))
    ''' <summary>
    ''' Starts at -999, a negative value that cannot equal any zero-based list position.
    ''' </summary>
    Public lngLastObjinTV As Long = -999
    ''' <summary>
    ''' Nothing until a root node is assigned, so code walking the tree from here must check for
    ''' Nothing first.
    ''' </summary>
    Public tvItemRaiz As TreeNode = Nothing

    ''' <summary>
    ''' These Long counters are shared across the module. x += 1 is a separate read, add and write,
    ''' so two threads incrementing together can lose a count, whereas Interlocked.Increment does
    ''' all three as one step.
    ''' </summary>
    Public lngADOtherObjectsCount As Long = 0
    Public lngADMsExchActiveSyncDeviceCount As Long = 0
    Public lngADDnsNodeCount As Long = 0
    Public lngADDnsZoneCount As Long = 0
    Public lngADContactCount As Long = 0
    Public lngADPrintQueueCount As Long = 0
    Public lngADUserCount As Long = 0
    Public lngADComputerCount As Long = 0
    Public lngADGroupCount As Long = 0
    Public lngADContainerCount As Long = 0
    Public lngADOrganizationalUnitCount As Long = 0
    Public lngADObjPropertiesCount As Long = 0
    Public lngDomainCount As Long = 0
    Public lngDomainControllersCount As Long = 0
    Public lngClassesCount As Long = 0
    ''' <summary>
    ''' Each element is itself a List(Of String), so the outer list only holds references, and every
    ''' inner list must be created before anything is added to it.
    ''' </summary>
    Public lstClassNames As New List(Of List(Of String))
    Public lngADObjCount As Long = 0
    ''' <summary>
    ''' Allows duplicates, and Contains scans the whole list, so checking n GUIDs against n entries
    ''' costs about n squared comparisons.
    ''' </summary>
    Public lstADObjGUID As New List(Of String)
    Public lngAttributesCount As Long = 0
    Public lngAttributeValues As Long = 0
    Public lngMaxPwdAge As Long = 0

    Public lstDomainUsersProperties As New List(Of List(Of String))
    Public lstDomainComputersProperties As New List(Of List(Of String))

    ''' <summary>
    ''' Each field holds the literal Show or Hide. VB's default binary string comparison is
    ''' case-sensitive, so hide would not match Hide. Disabled objects and zero-result test nodes
    ''' start hidden, while the six risk levels 0 to 5 start shown.
    ''' </summary>
    Public strBtnShowHideTVDisabledObjectsStatus As String = "Hide"
    Public strBtnShowHideTVNodesTestZeroStatus As String = "Hide"
    Public strBtnShowHideTVNodesLevel0RiskStatus As String = "Show"
    Public strBtnShowHideTVNodesLevel1RiskStatus As String = "Show"
    Public strBtnShowHideTVNodesLevel2RiskStatus As String = "Show"
    Public strBtnShowHideTVNodesLevel3RiskStatus As String = "Show"
    Public strBtnShowHideTVNodesLevel4RiskStatus As String = "Show"
    Public strBtnShowHideTVNodesLevel5RiskStatus As String = "Show"

    Public intErrorLogExecutionIteration As Integer = 0
    ''' <summary>
    ''' A HashSet(Of String) with the default comparer is ordinal and case-sensitive, so cn and CN
    ''' are two entries. Add returns False for an exact repeat instead of throwing.
    ''' </summary>
    Public lstHashSetAttributeNames As New HashSet(Of String)

    ''' <summary>
    ''' Created eagerly with every field at its default, so before a log-on IDAppUser is 0 and
    ''' AppUserLoggedIn is False.
    ''' </summary>
    Public clCurrentAppUser As New ClassAppUser

    ''' <summary>
    ''' The Date fields set to Nothing actually hold Date.MinValue, because a Date is a value type
    ''' and cannot be null. A test for "never logged off" therefore has to compare against
    ''' Date.MinValue.
    ''' </summary>
    Public Class ClassAppUser
        Public IDAppUser As Integer = 0
        Public AppUserName As String = ""
        Public AppUserPassword As String = ""
        Public AppUserFirstName As String = ""
        Public AppUserlastName As String = ""
        Public AppUserEmail As String = ""
        Public AppLogInDateTime As Date = Nothing
        Public AppLogOffDateTime As Date = Nothing
        Public AppUserIsAdmin As Boolean = False
        Public AppUserEnabled As Boolean = False
        Public AppUserStatusDate As Date = Nothing
        Public AppUserRegistrationDate As Date = Nothing
        Public AppUserLoggedIn As Boolean = False
    End Class
    ''' <summary>
    ''' Keeps two separate flags, so a copy can carry license data (boolCopyIsLicensed True) whose
    ''' validation fails (boolLicenseIsValid False). strInvalidLicenseReason holds the text for that
    ''' case, and intLicenseType starts at 1.
    ''' </summary>
    Public Class ClassLicenseInformation
        Public boolCopyIsLicensed As Boolean = False
        Public boolLicenseIsValid As Boolean = False
        Public strInvalidLicenseReason As String = ""
        Public intLicenseType As Integer = 1
        Public strCustomerName As String = ""
        Public strCompanyName As String = ""
        Public strCustomerEmail As String = ""

    End Class
    ''' <summary>
    ''' One Long counter per object kind, each starting at 0. Being a separate instance, it does not
    ''' change when the module-level lngAD counters change.
    ''' </summary>
    Public Class ClassNumberOfADObjects
        Public lngNumberOfDomain As Long = 0
        Public lngNumberOfDomainControllers As Long = 0
        Public lngNumberOfUsers As Long = 0
        Public lngNumberOfComputers As Long = 0
        Public lngNumberOfGroups As Long = 0
        Public lngNumberOfOrganizationalUnits As Long = 0
        Public lngNumberOfExchangeDevices As Long = 0
        Public lngNumberOfOtherObjects As Long = 0
    End Class

    ''' <summary>
    ''' Fields start at their type defaults: Strings are Nothing, numbers are 0 and Booleans are
    ''' False. For Strings, an attribute that was never set differs from an empty one only under Is
    ''' Nothing, since VB's = treats Nothing and "" as equal.
    ''' </summary>
    Public Class ClassUserAttributes

        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ACCOUNTEXPIRES As String
        Public ACCOUNTLOCKED As Boolean
        Public ADMINCOUNT As Integer
        Public ALTRECIPIENT As String
        Public ALTRECIPIENTBL As String
        Public BADPASSWORDTIME As String
        Public BADPWDCOUNT As Integer
        Public CN As String
        Public DESCRIPTION As String
        Public DISPLAYNAME As String
        Public DISTINGUISHEDNAME As String
        Public HOMEMDB As String
        Public ISCRITICALSYSTEMOBJECT As String
        Public LASTLOGON As String
        Public LASTLOGONTIMESTAMP As String
        Public LOCKOUTTIME As String
        Public LOGONCOUNT As Integer
        Public LOGONHOURS As String
        Public MAIL As String
        Public MAILNICKNAME As String
        Public MANAGEDOBJECTS As String
        Public MSNPALLOWDIALIN As Boolean
        Public NAME As String
        Public OBJECTCATEGORY As String
        Public OBJECTCLASS As String
        Public OBJECTSID As String
        Public PASSWORDEXPIRATIONDATE As String
        Public PATH As String
        Public PRIMARYGROUPID As String
        Public PROTOCOLSETTINGS As String
        Public PUBLICDELEGATES As String
        Public PUBLICDELEGATESBL As String
        Public PWDLASTSET As String
        Public SAMACCOUNTNAME As String
        Public SAMACCOUNTTYPE As String
        Public SERVICEPRINCIPALNAME As String
        Public SHOWINADVANCEDVIEWONLY As String
        Public SIDHISTORY As String
        Public THUMBNAILPHOTO As Boolean
        ''' <summary>
        ''' The number in each UAC_ name is the one-based bit position of that userAccountControl
        ''' flag, so its mask is 2 to the power n-1: UAC_02 is 2, UAC_10 is 512 and UAC_17 is 65536.
        ''' A USERACCOUNTCONTROL of 514 is 512 + 2, so it has UAC_10 and UAC_02 set and no other.
        ''' </summary>
        Public UAC_02_ACCOUNTDISABLE As Integer
        Public UAC_04_HOMEDIR_REQUIRED As Integer
        Public UAC_05_LOCKOUT As Integer
        Public UAC_06_PASSWD_NOTREQD As Integer
        Public UAC_07_PASSWD_CANT_CHANGE As Integer
        Public UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED As Integer
        Public UAC_10_NORMAL_ACCOUNT As Integer
        Public UAC_12_INTERDOMAIN_TRUST_ACCOUNT As Integer
        Public UAC_13_WORKSTATION_TRUST_ACCOUNT As Integer
        Public UAC_14_SERVER_TRUST_ACCOUNT As Integer
        Public UAC_17_DONT_EXPIRE_PASSWORD As Integer
        Public UAC_18_MNS_LOGON_ACCOUNT As Integer
        Public UAC_19_SMARTCARD_REQUIRED As Integer
        Public UAC_20_TRUSTED_FOR_DELEGATION As Integer
        Public UAC_21_NOT_DELEGATED As Integer
        Public UAC_22_USE_DES_KEY_ONLY As Integer
        Public UAC_23_DONT_REQ_PREAUTH As Integer
        Public UAC_24_PASSWORD_EXPIRED As Integer
        Public UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION As Integer
        Public UAC_26_NO_AUTH_DATA_REQUIRED As Integer
        Public UAC_27_PARTIAL_SECRETS_ACCOUNT As Integer
        ''' <summary>
        ''' An Integer holds every flag listed above, the highest being UAC_27 at 2 to the 26th,
        ''' which is 67108864.
        ''' </summary>
        Public USERACCOUNTCONTROL As Integer
        Public USERCANCHANGEPASSWORD As Boolean
        Public USERCERTIFICATE As Boolean
        Public USERPARAMETERS As Boolean
        Public USERPRINCIPALNAME As String
        Public WHENCHANGED As String
        Public WHENCREATED As String
        Public WWWHOMEPAGE As String
    End Class
    ''' <summary>
    ''' The four lists give the same failures at year, month, day and hour grain. None of them is
    ''' created here, so each must be assigned a New list before Add.
    ''' </summary>
    Public Class ClassAllFailedLogOnInformation
        Public TotalNumberOfAccountsWithFailedLog As Integer
        Public TotalNumberofFailedLogOnAttempts As Integer
        Public NumberOfYears As Integer
        Public NumberOfMonths As Integer
        Public NumberOfDays As Integer
        Public NumberOfHours As Integer
        Public lstClFailedLogOnByYear As List(Of ClassFailedLogOnByYear)
        Public lstClFailedLogOnByYearMonth As List(Of ClassFailedLogOnByYearMonth)
        Public lstClFailedLogOnByYearMonthDay As List(Of ClassFailedLogOnByYearMonthDay)
        Public lstClFailedLogOnByYearMonthDayHour As List(Of ClassFailedLogOnByYearMonthDayHour)
    End Class
    ''' <summary>
    ''' One bucket per year. Its per-controller list is Nothing until assigned.
    ''' </summary>
    Public Class ClassFailedLogOnByYear
        Public FailedLogOnByYear As String
        Public FailedLogOn_Year As String
        ''' <summary>
        ''' Accounts and attempts are counted apart because one account can fail several times:
        ''' three accounts with 2, 1 and 4 failures give 3 accounts and 7 attempts.
        ''' </summary>
        Public intNumberOfAccounts As Integer
        Public intNumberOfAttempts As Integer
        Public lstClFailedLogOnUserInformation As List(Of ClassFailedLogOnUserInformation)
    End Class
    ''' <summary>
    ''' Each finer bucket repeats its parent's key, as FailedLogOnByYear does here and
    ''' FailedLogOnByYearMonth does in the day class. That lets a month, day or hour be matched to
    ''' its parent by string equality.
    ''' </summary>
    Public Class ClassFailedLogOnByYearMonth
        Public FailedLogOnByYearMonth As String
        Public FailedLogOnByYear As String
        Public FailedLogOn_Year As String
        Public FailedLogOn_Month As String
        Public intNumberOfAccounts As Integer
        Public intNumberOfAttempts As Integer
        Public lstClFailedLogOnUserInformation As List(Of ClassFailedLogOnUserInformation)
    End Class
    Public Class ClassFailedLogOnByYearMonthDay
        Public FailedLogOnByYearMonthDay As String
        Public FailedLogOnByYearMonth As String
        Public FailedLogOn_Year As String
        Public FailedLogOn_Month As String
        Public FailedLogOn_Day As String
        Public intNumberOfAccounts As Integer
        Public intNumberOfAttempts As Integer
        Public lstClFailedLogOnUserInformation As List(Of ClassFailedLogOnUserInformation)
    End Class
    Public Class ClassFailedLogOnByYearMonthDayHour
        Public FailedLogOnByYearMonthDayHour As String
        Public FailedLogOnByYearMonthDay As String
        Public FailedLogOn_Year As String
        Public FailedLogOn_Month As String
        Public FailedLogOn_Day As String
        Public FailedLogOn_Hour As String
        Public intNumberOfAccounts As Integer
        Public intNumberOfAttempts As Integer
        Public lstClFailedLogOnUserInformation As List(Of ClassFailedLogOnUserInformation)
    End Class
    ''' <summary>
    ''' In Active Directory, badPwdCount, badPasswordTime and lastLogon are kept by each domain
    ''' controller and not replicated, so every value here is tied to DCNAME. The same account can
    ''' appear once per controller with different counts.
    ''' </summary>
    Public Class ClassFailedLogOnUserInformation
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public DCNAME As String
        Public DISTINGUISHEDNAME As String
        Public BADPASSWORDTIME_IN_DC As String
        Public BADPWDCOUNT_IN_DC As Integer
        Public LASTLOGON_IN_DC As String
    End Class

    ''' <summary>
    ''' The day counts sit beside the raw whenCreated and whenChanged strings and are a snapshot, so
    ''' they do not advance after being set. lstOrganizationalUnitObjectsGUID is Nothing until
    ''' assigned.
    ''' </summary>
    Public Class ClassOrganizationalUnitsAttributes

        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public Name As String
        Public DistinguishedName As String
        Public OU As String
        Public Description As String
        Public whenCreated As String
        Public whenChanged As String
        Public NumberOfDaysAfterBeingCreated As Integer
        Public NumberOfDaysAfterBeingChanged As Integer
        Public Path As String
        Public lstOrganizationalUnitObjectsGUID As List(Of String)

    End Class
    ''' <summary>
    ''' ObjectParentGUID links a member to the GUID of the OU holding it, and SchemaClassName gives
    ''' its kind for the per-type tallies below.
    ''' </summary>
    Public Class ClassOrganizationalUnitsMembers
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectParentGUID As String
        Public SchemaClassName As String
        Public Name As String
        Public DistinguishedName As String
        Public Status As String
        Public whenCreated As String
        Public whenChanged As String
    End Class
    ''' <summary>
    ''' One row per schema class name with the number of OU members of that class, so a mix of 4
    ''' users and 2 computers gives two rows.
    ''' </summary>
    Public Class ClassOrganizationalUnitMemberType
        Public SchemaClassName As String
        Public NumberOfMembers As Integer
    End Class
    ''' <summary>
    ''' Shares its five-field shape with the Exchange device, computer and group result classes
    ''' below: a count, a title, a risk level, its description and a link. All start at 0 or "", so
    ''' an unfilled result reads as empty rather than Nothing.
    ''' </summary>
    Public Class ClassOUsTestResults
        Public NumberOfOUs As Integer = 0
        Public Report_Title As String = ""
        Public Risk_Level As Integer = 0
        Public Risk_Description As String = ""
        Public WS_Link As String = ""
    End Class

    ''' <summary>
    ''' Every member is created with New, so each test slot exists from construction and can be
    ''' filled in any order without a null check.
    ''' </summary>
    Public Class ClassOUTests
        Public NumberOfMembersByOU As New ClassOUsTestResults
        Public OUMembers As New ClassOUsTestResults
        Public OUsWithoutMembers As New ClassOUsTestResults
    End Class
    ''' <summary>
    ''' MSExchDeviceAccessState keeps the raw value, with its reason and description beside it.
    ''' NumberOfDaysAfterFirstSync, like the other day counts, stays fixed once set.
    ''' </summary>
    Public Class ClassExchangeDeviceAttributes
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public Name As String
        Public Cn As String
        Public DistinguishedName As String
        Public MSExchDeviceAccessState As String
        Public MSExchDeviceAccessStateReason As String
        Public MSExchDeviceAccessStateDescription As String
        Public MSExchDeviceEASVersion As String
        Public MSExchDeviceFriendlyName As String
        Public MSExchDeviceID As String
        Public MSExchDeviceIMEI As String
        Public MSExchDeviceMobileOperator As String
        Public MSExchDeviceModel As String
        Public MSExchDeviceOS As String
        Public MSExchDeviceType As String
        Public MSExchDeviceUserAgent As String
        Public MSExchFirstSyncTime As String
        Public NumberOfDaysAfterFirstSync As Integer
        Public MSExchUserDisplayName As String
        Public whenCreated As String
        Public whenChanged As String
        Public NumberOfDaysAfterBeingCreated As Integer
        Public NumberOfDaysAfterBeingChanged As Integer
        Public Path As String
        Public DeviceUserCommonName As String
        Public DeviceUserName As String
    End Class

    ''' <summary>
    ''' Each of these grouping classes maps one key value to the GUIDs of the devices sharing it.
    ''' The list is declared without New, so it must be assigned before the first Add.
    ''' </summary>
    Public Class ClassDeviceByUserName
        Public DeviceUserName As String
        Public lstDeviceObjectGUID As List(Of String)
    End Class

    Public Class ClassDeviceByDeviceID
        Public MSExchDeviceID As String
        Public lstDeviceObjectGUID As List(Of String)
    End Class

    Public Class ClassDeviceByDeviceType
        Public MSExchDeviceType As String
        Public lstDeviceObjectGUID As List(Of String)
    End Class
    Public Class ClassDeviceByDeviceOS
        Public MSExchDeviceOS As String
        Public lstDeviceObjectGUID As List(Of String)
    End Class

    Public Class ClassDeviceByDeviceAccessState
        Public MSExchDeviceAccessState As String
        Public DeviceAccessStateDescription As String
        Public lstDeviceObjectGUID As List(Of String)
    End Class

    Public Class ClassExchDevicesTestResults
        Public NumberOfExchDevices As Integer = 0
        Public Report_Title As String = ""
        Public Risk_Level As Integer = 0
        Public Risk_Description As String = ""
        Public WS_Link As String = ""
    End Class

    ''' <summary>
    ''' Same pattern as ClassOUTests, with every test slot created up front.
    ''' </summary>
    Public Class ClassExchDeviceTests
        Public ExchDevicesByUser As New ClassExchDevicesTestResults
        Public ExchDevicesOS As New ClassExchDevicesTestResults
        Public ExchDevicesType As New ClassExchDevicesTestResults
        Public ExchDevicesAccessState As New ClassExchDevicesTestResults
    End Class

    ''' <summary>
    ''' The UAC_ flags here are Strings, not the Integers used in ClassUserAttributes. Comparing one
    ''' with a number relies on VB's implicit conversion, which throws InvalidCastException when the
    ''' text is empty or not numeric.
    ''' </summary>
    Public Class ClassComputerAttributes

        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectSID As String
        Public SID As String
        Public RID As String
        Public Name As String
        Public Cn As String
        Public DistinguishedName As String
        Public DNSHostName As String
        Public LastLogon As String
        Public LastLogonTimeStamp As String
        Public NumberOfDaysAfterLastLogOn As Integer
        Public OperatingSystem As String
        Public OperatingSystemServicePack As String
        Public OperatingSystemVersion As String
        Public OSBuildNumber As String
        Public OSEndOfSupport As String
        Public NumberOfDaysAfterOSEndOfSupport As Integer
        Public PrimaryGroupID As String
        Public PrimaryGroupName As String
        Public ServicePrincipalName As String
        ''' <summary>
        ''' Created with New, unlike the lists in the grouping classes, so Add works at once. The
        ''' raw ServicePrincipalName string above is kept next to the parsed entries.
        ''' </summary>
        Public lstServicePrincipalName As New List(Of ClassServicePrincipalName)
        Public UAC_02_AccountDisable As String
        Public UAC_06_PassWD_NotReqd As String
        Public UAC_13_WorkStation_Trust_Account As String
        Public UAC_17_Dont_Expire_Password As String
        Public UAC_20_Trusted_For_Delegation As String
        Public WhenChanged As String
        Public WhenCreated As String
        Public NumberOfDaysAfterBeingCreated As Integer
        Public NumberOfDaysAfterBeingChanged As Integer
        Public Path As String
        Public RiskLevel As Integer
        Public RiskLevelDescription As String

    End Class

    ''' <summary>
    ''' A service principal name has the form serviceclass/host:port/servicename, where the port and
    ''' service name are optional. For HTTP/srv01:8080, the class is HTTP, the host is srv01 and the
    ''' port is 8080, while ServiceName stays unset.
    ''' </summary>
    Public Class ClassServicePrincipalName
        Public ServiceClass As String
        Public Host As String
        Public Port As String
        Public ServiceName As String
        Public SPNApplication As String
    End Class

    ''' <summary>
    ''' Maps one service class to the computers that register it. The list is declared without New,
    ''' so it must be assigned before Add.
    ''' </summary>
    Public Class ClassComputersBySPN
        Public ServiceClass As String
        Public lstComputerObjectGUID As List(Of String)
    End Class

    Public Class ClassSPNApplication
        Public SPNName As String
        Public Application As String
    End Class

    ''' <summary>
    ''' Unlike the SPN grouping, its list is created with New, so computers can be added as soon as
    ''' the object exists.
    ''' </summary>
    Public Class ClassComputersByPrimaryGroup
        Public PrimaryGroupID As String
        Public PrimaryGroupName As String
        Public lstComputerObjectGUID As New List(Of String)
    End Class

    ''' <summary>
    ''' A RID is the last sub-authority of a SID, so a SID ending in -1105 has RID 1105. In Active
    ''' Directory a primaryGroupID holds the RID of that group, so equal values link an object to
    ''' its group record.
    ''' </summary>
    Public Class ClassPrimaryGroupInformation
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectSID As String
        Public Name As String
        Public Cn As String
        Public SID As String
        Public RID As String
    End Class

    ''' <summary>
    ''' Describes one OS release and counts the domain computers running it. The day count since end
    ''' of support sits beside the raw OSEndOfSupport string and stays fixed once set.
    ''' </summary>
    Public Class ClassOSVersion
        Public OSType As String
        Public OSName As String
        Public OSReleaseDate As String
        Public OSVersion As String
        Public OSVersionNumber As String
        Public OSBuildNumber As String
        Public OSEndOfSupport As String
        Public NumberOfComputersInDomain As Integer
        Public NumberOfDaysAfterOSEndOfSupport As Integer
        Public RiskLevel As Integer
        Public RiskLevelDescription As String
    End Class
    Public Class ClassComputersTestResults
        Public NumberOfComputers As Integer = 0
        Public Report_Title As String = ""
        Public Risk_Level As Integer = 0
        Public Risk_Description As String = ""
        Public WS_Link As String = ""
    End Class

    ''' <summary>
    ''' Every test slot is created with New, as in the other Tests classes.
    ''' </summary>
    Public Class ClassComputerTests
        Public ComputersInAD As New ClassComputersTestResults
        Public ComputersOSLifecycle As New ClassComputersTestResults
        Public ComputersSPNs As New ClassComputersTestResults
        Public ComputersAccountStatus As New ClassComputersTestResults
        Public ComputersWithUnknownOS As New ClassComputersTestResults
    End Class
    ''' <summary>
    ''' In Active Directory, groupType is a signed 32-bit value whose top bit marks a security
    ''' group, so security groups read negative: a global security group is -2147483646, which is
    ''' 0x80000002. Member and MemberOf keep the raw text, and the two lists beside them are created
    ''' eagerly.
    ''' </summary>
    Public Class ClassGroupAttributes
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public Name As String
        Public Cn As String
        Public ObjectSID As String
        Public SID As String
        Public RID As String
        Public GroupType As Long
        Public GroupTypeDescription As String
        Public DistinguishedName As String
        Public Info As String
        Public Description As String
        Public Member As String
        Public lstClassGroupMember As New List(Of ClassGroupMember)
        Public MemberOf As String
        Public lstClassGroupMemberOf As New List(Of ClassGroupMemberOf)
        Public WhenCreated As String
        Public WhenChanged As String
        Public Path As String
        Public IsPrivilegedGroup As Boolean
        Public IsPrimaryGroup As Boolean
        ''' <summary>
        ''' Each Contains flag has a Number count beside it as a separate field, so setting one does
        ''' not update the other. ContainsUsers can read True with NumberOfUsers at 0 unless both
        ''' are set together.
        ''' </summary>
        Public ContainsUsers As Boolean
        Public NumberOfUsers As Integer
        Public NumberOfUsersAsPrimaryGroup As Integer
        Public ContainsForeignSecurityPrincipals As Boolean
        Public NumberOfForeignSecurityPrincipals As Integer
        Public ContainsComputers As Boolean
        Public NumberOfComputers As Integer
        Public ContainsOtherTypeOfObjects As Boolean
        Public NumberOfOtherTypeOfObjects As Integer
        Public NumberOfDaysAfterBeingCreated As Integer
        Public NumberOfDaysAfterBeingChanged As Integer

        Public RiskLevel As Integer

    End Class
    ''' <summary>
    ''' GroupMemberType and GroupMemberStatus are free text, so comparisons against them must match
    ''' the exact spelling stored.
    ''' </summary>
    Public Class ClassGroupMember
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectSID As String
        Public DistinguishedName As String
        Public Name As String
        Public SamAccountName As String
        Public GroupMemberType As String
        Public GroupMemberStatus As String
    End Class
    ''' <summary>
    ''' UAC_02_ACCOUNTDISABLE is a String here, as in ClassComputerAttributes, not the Integer used
    ''' in ClassUserAttributes.
    ''' </summary>
    Public Class ClassADObjectInfo
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectSID As String
        Public Name As String
        Public DistinguishedName As String
        Public SamAccountName As String
        Public PrimaryGroupID As String
        Public UAC_02_ACCOUNTDISABLE As String
        Public SchemaClassName As String
        Public NumberOfGroupsThatIsMemberOf As Integer
        Public RiskLevel As Integer
    End Class
    Public Class ClassGroupMemberOf
        Public IDAdObject As Integer
        Public ObjectGUID As String
        Public ObjectSID As String
        Public DistinguishedName As String
        Public Name As String
    End Class
    Public Class ClassGroupsTestResults
        Public NumberOfGroups As Integer = 0
        Public Report_Title As String = ""
        Public Risk_Level As Integer = 0
        Public Risk_Description As String = ""
        Public WS_Link As String = ""
    End Class
    ''' <summary>
    ''' Eight group test slots, all created up front, so a report can read any of them before it is
    ''' filled and see 0 and "".
    ''' </summary>
    Public Class ClassGroupTests
        Public GroupsInAD As New ClassGroupsTestResults
        Public GroupMembers As New ClassGroupsTestResults
        Public GroupsByUser As New ClassGroupsTestResults
        Public PrivilegedGroupMembers As New ClassGroupsTestResults
        Public UniversalSecurityGroupMembers As New ClassGroupsTestResults
        Public GroupsWithoutMembers As New ClassGroupsTestResults
        Public GroupsWithFSP As New ClassGroupsTestResults
        Public GroupsByRiskLevel As New ClassGroupsTestResults
    End Class
    Public Class ClassDomainControllersAttributes
        Public IDDomainController As Integer = 0
        Public DomainControllerName As String = ""
    End Class
    ''' <summary>
    ''' ForestMode holds the numeric level and ForestModeLevel its text. Sites,
    ''' ApplicationPartitions and GlobalCatalogs are single Strings, so several names have to be
    ''' joined into one value.
    ''' </summary>
    Public Class ClassForestInformation
        Public ForestName As String = ""
        Public RootDomain As String = ""
        Public Sites As String = ""
        Public ForestMode As Integer = 0
        Public ForestModeLevel As String = ""
        Public ApplicationPartitions As String = ""
        Public GlobalCatalogs As String = ""
        Public NamingRoleOwner As String = ""
        Public SchemaRoleOwner As String = ""
        Public IDForest As Integer = 0
    End Class
    ''' <summary>
    ''' TvForestParentNode is the only field with no default, so it is Nothing until a node is
    ''' assigned. Nodes belonging to a TreeView should be changed only on the thread that created
    ''' that control.
    ''' </summary>
    Public Class ClassDomainInfomation
        Public ForestName As String = ""
        Public DomainName As String = ""
        Public DomainMode As Integer = 0
        Public DomainModeLevel As String = ""
        Public ParentDomainID As Integer = 0
        Public ParentDomainName As String = ""
        Public InfrastructureRoleOwner As String = ""
        Public PdcRoleOwner As String = ""
        Public RidRoleOwner As String = ""
        Public IDForest As Integer = 0
        Public IDDomain As Integer = 0
        Public TvForestParentNode As TreeNode
    End Class
    ''' <summary>
    ''' DomainControllerFunctionality is numeric with a text level beside it, while the forest and
    ''' domain functionality are kept only as text.
    ''' </summary>
    Public Class ClassDomainRootDSEInformation
        Public ForestFunctionality As String = ""
        Public DomainFunctionality As String = ""
        Public DomainControllerFunctionality As Integer = 0
        Public DomainControllerFunctionalityLevel As String = ""
        Public NamingContexts As String = ""
        Public RootDomainNamingContext As String = ""
        Public DefaultNamingContext As String = ""
        Public SchemaNamingContext As String = ""
        Public ISGlobalCatalogReady As String = ""
        Public ISSynchronized As String = ""
        Public LDAPServiceName As String = ""
        Public SupportedLDAPVersion As String = ""
        Public ServerName As String = ""
        Public DNSHostName As String = ""
        Public IDForest As Integer = 0
        Public IDDomain As Integer = 0
        Public TvDomainParentNode As TreeNode
    End Class
    ''' <summary>
    ''' Several settings appear twice, as display text and as an Integer: LockOutDuration with
    ''' LockOutDurationValue, MaxPwdAge with MaxPwdAgeValue, and so on. Arithmetic works on the
    ''' Integer fields, since the text forms would need parsing. LockOutDuration_Seconds adds a
    ''' third form, in which 30 minutes is 1800.
    ''' </summary>
    Public Class ClassDomainPolicyInformation
        Public Policy As String = ""
        Public AuditingPolicy As String = ""
        Public ForceLogOff As String = ""
        Public LockOutDuration As String = ""
        Public LockOutDurationValue As Integer = 0
        Public LockOutDuration_Seconds As String = ""
        Public LockOutObservationWindow As String = ""
        Public LockOutThreshold As String = ""
        Public LockOutThresholdValue As Integer = 0
        Public MaxPwdAgeValue As Integer = 0
        Public MaxPwdAge As String = ""
        Public MinPwdAge As String = ""
        Public MinPwdLengthValue As Integer = 0
        Public MinPwdLength As String = ""
        Public MSDSBehaviorVersion As String = ""
        Public MSDSPwdComplexityEnabled As String = ""
        Public MSDSPwdReversibleEncryptionEnabled As String = ""
        Public MSDSPwdSettingsPrecedence As String = ""
        Public MSDSPSOAppliesTo As String = ""
        Public Name As String = ""
        Public PwdHistoryLengthValue As Integer = 0
        Public PwdHistoryLength As String = ""
        Public PwdProperties As String = ""
        Public WhenChanged As String = ""
        Public WhenCreated As String = ""
        Public IDForest As Integer = 0
        Public IDDomain As Integer = 0
        Public TvDomainParentNode As TreeNode
    End Class

    ''' <summary>
    ''' In Active Directory, trustDirection is 0 for disabled, 1 for inbound, 2 for outbound and 3
    ''' for both, and TrustDirectionValue keeps that number beside its text.
    ''' </summary>
    Public Class ClassDomainTrustInformation
        Public FlatName As String = ""
        Public Name As String = ""
        Public TrustAttributes As String = ""
        Public TrustDirectionValue As Integer = 0
        Public TrustDirection As String = ""
        Public TrustPartner As String = ""
        Public TrustType As String = ""
        Public MSDSSupportedEncryptionTypes As String = ""
        Public IDForest As Integer = 0
        Public IDDomain As Integer = 0
        Public TvDomainParentNode As TreeNode
    End Class
    ''' <summary>
    ''' Roles, Partitions and the connection fields are single Strings, so several values have to be
    ''' joined into one.
    ''' </summary>
    Public Class ClassDomainControllerInformation
        Public Name As String = ""
        Public Forest As String = ""
        Public Domain As String = ""
        Public Roles As String = ""
        Public SiteName As String = ""
        Public IsGlobalCatalog As String = ""
        Public InboundConnections As String = ""
        Public OutboundConnections As String = ""
        Public Partitions As String = ""
        Public IPAddress As String = ""
        Public OSVersion As String = ""
        Public IDForest As Integer = 0
        Public IDDomain As Integer = 0
        Public TvDomainParentNode As TreeNode
    End Class

    ''' <summary>
    ''' Each checked setting carries its value, a risk level and that level's description. The mode
    ''' and trust settings add a text description of the value itself. Everything starts at 0, False
    ''' or "", so a setting that was never tested reads as risk level 0.
    ''' </summary>
    Public Class ClassAdStructureTestResults
        Public ForestMode As Integer = 0
        Public ForestModeDescription As String = ""
        Public ForestModeRiskLevel As Integer = 0
        Public ForestModeRiskLevelDescription As String = ""
        Public DomainMode As Integer = 0
        Public DomainModeDescription As String = ""
        Public DomainModeRiskLevel As Integer = 0
        Public DomainModeRiskLevelDescription As String = ""
        Public DomainControllerFunctionality As Integer = 0
        Public DomainControllerFunctionalityDescription As String = ""
        Public DomainControllerFunctionalityRiskLevel As Integer = 0
        Public DomainControllerFunctionalityRiskLevelDescription As String = ""
        Public LockoutDuration As Integer = 0
        Public LockoutDurationRiskLevel As Integer = 0
        Public LockoutDurationRiskLevelDescription As String = ""
        Public LockOutThreshold As Integer = 0
        Public LockOutThresholdRiskLevel As Integer = 0
        Public LockOutThresholdRiskLevelDescription As String = ""
        Public MaxPwdAge As Integer = 0
        Public MaxPwdAgeRiskLevel As Integer = 0
        Public MaxPwdAgeRiskLevelDescription As String = ""
        Public MinPwdLength As Integer = 0
        Public MinPwdLengthRiskLevel As Integer = 0
        Public MinPwdLengthRiskLevelDescription As String = ""
        Public PwdComplexityEnabled As Boolean = False
        Public PwdComplexityEnabledRiskLevel As Integer = 0
        Public PwdComplexityEnabledRiskLevelDescription As String = ""
        Public PwdReversibleEncryptionEnabled As Boolean = False
        Public PwdReversibleEncryptionEnabledRiskLevel As Integer = 0
        Public PwdReversibleEncryptionEnabledRiskLevelDescription As String = ""
        Public PwdHistoryLength As Integer = 0
        Public PwdHistoryLengthRiskLevel As Integer = 0
        Public PwdHistoryLengthRiskLevelDescription As String = ""
        Public TrustDirection As Integer = 0
        Public TrustDirectionDescription As String = ""
        Public TrustDirectionRiskLevel As Integer = 0
        Public TrustDirectionRiskLevelDescription As String = ""
    End Class
    ''' <summary>
    ''' Every criterion appears twice, once for enabled and once for disabled accounts, each with
    ''' five members: a count, its risk level, the risk text, a report link and the list of matching
    ''' accounts. The count is a separate field from the list's Count, so after 3 accounts are added
    ''' to lstUserAccounts_Enabled, UserAccounts_Enabled still reads 0 until it is set.
    ''' </summary>
    Public Class ClassUserAccountsTestResults
        Public UserAccounts As Integer = 0
        Public UserAccounts_Risk As Integer = 0
        Public UserAccounts_RiskDescription As String = ""
        Public UserAccounts_ReportLink As String = ""
        Public UserAccounts_Enabled As Integer = 0
        Public UserAccounts_Enabled_Risk As Integer = 0
        Public UserAccounts_Enabled_RiskDescription As String = ""
        Public UserAccounts_Enabled_ReportLink As String = ""
        ''' <summary>
        ''' All lists in this class are created with New, so a criterion with no matches has an
        ''' empty list, not Nothing.
        ''' </summary>
        Public lstUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public UserAccounts_Disabled As Integer = 0
        Public UserAccounts_Disabled_Risk As Integer = 0
        Public UserAccounts_Disabled_RiskDescription As String = ""
        Public UserAccounts_Disabled_ReportLink As String = ""
        Public lstUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public LockedUserAccounts_Enabled As Integer = 0
        Public LockedUserAccounts_Enabled_Risk As Integer = 0
        Public LockedUserAccounts_Enabled_RiskDescription As String = ""
        Public LockedUserAccounts_Enabled_ReportLink As String = ""
        Public lstLockedUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public LockedUserAccounts_Disabled As Integer = 0
        Public LockedUserAccounts_Disabled_Risk As Integer = 0
        Public LockedUserAccounts_Disabled_RiskDescription As String = ""
        Public LockedUserAccounts_Disabled_ReportLink As String = ""
        Public lstLockedUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public UnLockedUserAccounts_Enabled As Integer = 0
        Public UnLockedUserAccounts_Enabled_Risk As Integer = 0
        Public UnLockedUserAccounts_Enabled_RiskDescription As String = ""
        Public UnLockedUserAccounts_Enabled_ReportLink As String = ""
        Public lstUnLockedUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public UnLockedUserAccounts_Disabled As Integer = 0
        Public UnLockedUserAccounts_Disabled_Risk As Integer = 0
        Public UnLockedUserAccounts_Disabled_RiskDescription As String = ""
        Public UnLockedUserAccounts_Disabled_ReportLink As String = ""
        Public lstUnLockedUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public NormalUserAccounts_Enabled As Integer = 0
        Public NormalUserAccounts_Enabled_Risk As Integer = 0
        Public NormalUserAccounts_Enabled_RiskDescription As String = ""
        Public NormalUserAccounts_Enabled_ReportLink As String = ""
        Public lstNormalUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public NormalUserAccounts_Disabled As Integer = 0
        Public NormalUserAccounts_Disabled_Risk As Integer = 0
        Public NormalUserAccounts_Disabled_RiskDescription As String = ""
        Public NormalUserAccounts_Disabled_ReportLink As String = ""
        Public lstNormalUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public AbNormalUserAccounts_Enabled As Integer = 0
        Public AbNormalUserAccounts_Enabled_Risk As Integer = 0
        Public AbNormalUserAccounts_Enabled_RiskDescription As String = ""
        Public AbNormalUserAccounts_Enabled_ReportLink As String = ""
        Public lstAbNormalUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public AbNormalUserAccounts_Disabled As Integer = 0
        Public AbNormalUserAccounts_Disabled_Risk As Integer = 0
        Public AbNormalUserAccounts_Disabled_RiskDescription As String = ""
        Public AbNormalUserAccounts_Disabled_ReportLink As String = ""
        Public lstAbNormalUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public MemberOfProtectGroupUserAccounts_Enabled As Integer = 0
        Public MemberOfProtectGroupUserAccounts_Enabled_Risk As Integer = 0
        Public MemberOfProtectGroupUserAccounts_Enabled_RiskDescription As String = ""
        Public MemberOfProtectGroupUserAccounts_Enabled_ReportLink As String = ""
        Public lstMemberOfProtectGroupUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public MemberOfProtectGroupUserAccounts_Disabled As Integer = 0
        Public MemberOfProtectGroupUserAccounts_Disabled_Risk As Integer = 0
        Public MemberOfProtectGroupUserAccounts_Disabled_RiskDescription As String = ""
        Public MemberOfProtectGroupUserAccounts_Disabled_ReportLink As String = ""
        Public lstMemberOfProtectGroupUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public NotMemberOfProtectGroupUserAccounts_Enabled As Integer = 0
        Public NotMemberOfProtectGroupUserAccounts_Enabled_Risk As Integer = 0
        Public NotMemberOfProtectGroupUserAccounts_Enabled_RiskDescription As String = ""
        Public NotMemberOfProtectGroupUserAccounts_Enabled_ReportLink As String = ""
        Public lstNotMemberOfProtectGroupUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public NotMemberOfProtectGroupUserAccounts_Disabled As Integer = 0
        Public NotMemberOfProtectGroupUserAccounts_Disabled_Risk As Integer = 0
        Public NotMemberOfProtectGroupUserAccounts_Disabled_RiskDescription As String = ""
        Public NotMemberOfProtectGroupUserAccounts_Disabled_ReportLink As String = ""
        Public lstNotMemberOfProtectGroupUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public MovedFromAnotherDomainUserAccounts_Enabled As Integer = 0
        Public MovedFromAnotherDomainUserAccounts_Enabled_Risk As Integer = 0
        Public MovedFromAnotherDomainUserAccounts_Enabled_RiskDescription As String = ""
        Public MovedFromAnotherDomainUserAccounts_Enabled_ReportLink As String = ""
        Public lstMovedFromAnotherDomainUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public MovedFromAnotherDomainUserAccounts_Disabled As Integer = 0
        Public MovedFromAnotherDomainUserAccounts_Disabled_Risk As Integer = 0
        Public MovedFromAnotherDomainUserAccounts_Disabled_RiskDescription As String = ""
        Public MovedFromAnotherDomainUserAccounts_Disabled_ReportLink As String = ""
        Public lstMovedFromAnotherDomainUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public WithEmailAddressUserAccounts_Enabled As Integer = 0
        Public WithEmailAddressUserAccounts_Enabled_Risk As Integer = 0
        Public WithEmailAddressUserAccounts_Enabled_RiskDescription As String = ""
        Public WithEmailAddressUserAccounts_Enabled_ReportLink As String = ""
        Public lstWithEmailAddressUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public WithEmailAddressUserAccounts_Disabled As Integer = 0
        Public WithEmailAddressUserAccounts_Disabled_Risk As Integer = 0
        Public WithEmailAddressUserAccounts_Disabled_RiskDescription As String = ""
        Public WithEmailAddressUserAccounts_Disabled_ReportLink As String = ""
        Public lstWithEmailAddressUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public WithPhotoInADUserAccounts_Enabled As Integer = 0
        Public WithPhotoInADUserAccounts_Enabled_Risk As Integer = 0
        Public WithPhotoInADUserAccounts_Enabled_RiskDescription As String = ""
        Public WithPhotoInADUserAccounts_Enabled_ReportLink As String = ""
        Public lstWithPhotoInADUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public WithPhotoInADUserAccounts_Disabled As Integer = 0
        Public WithPhotoInADUserAccounts_Disabled_Risk As Integer = 0
        Public WithPhotoInADUserAccounts_Disabled_RiskDescription As String = ""
        Public WithPhotoInADUserAccounts_Disabled_ReportLink As String = ""
        Public lstWithPhotoInADUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public WithPublicKeysUserAccounts_Enabled As Integer = 0
        Public WithPublicKeysUserAccounts_Enabled_Risk As Integer = 0
        Public WithPublicKeysUserAccounts_Enabled_RiskDescription As String = ""
        Public WithPublicKeysUserAccounts_Enabled_ReportLink As String = ""
        Public lstWithPublicKeysUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public WithPublicKeysUserAccounts_Disabled As Integer = 0
        Public WithPublicKeysUserAccounts_Disabled_Risk As Integer = 0
        Public WithPublicKeysUserAccounts_Disabled_RiskDescription As String = ""
        Public WithPublicKeysUserAccounts_Disabled_ReportLink As String = ""
        Public lstWithPublicKeysUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public WithHomePageUserAccounts_Enabled As Integer = 0
        Public WithHomePageUserAccounts_Enabled_Risk As Integer = 0
        Public WithHomePageUserAccounts_Enabled_RiskDescription As String = ""
        Public WithHomePageUserAccounts_Enabled_ReportLink As String = ""
        Public lstWithHomePageUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public WithHomePageUserAccounts_Disabled As Integer = 0
        Public WithHomePageUserAccounts_Disabled_Risk As Integer = 0
        Public WithHomePageUserAccounts_Disabled_RiskDescription As String = ""
        Public WithHomePageUserAccounts_Disabled_ReportLink As String = ""
        Public lstWithHomePageUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public ManageOtherADObjectsUserAccounts_Enabled As Integer = 0
        Public ManageOtherADObjectsUserAccounts_Enabled_Risk As Integer = 0
        Public ManageOtherADObjectsUserAccounts_Enabled_RiskDescription As String = ""
        Public ManageOtherADObjectsUserAccounts_Enabled_ReportLink As String = ""
        Public lstManageOtherADObjectsUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public ManageOtherADObjectsUserAccounts_Disabled As Integer = 0
        Public ManageOtherADObjectsUserAccounts_Disabled_Risk As Integer = 0
        Public ManageOtherADObjectsUserAccounts_Disabled_RiskDescription As String = ""
        Public ManageOtherADObjectsUserAccounts_Disabled_ReportLink As String = ""
        Public lstManageOtherADObjectsUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public DomainToDomainTrustUserAccounts_Enabled As Integer = 0
        Public DomainToDomainTrustUserAccounts_Enabled_Risk As Integer = 0
        Public DomainToDomainTrustUserAccounts_Enabled_RiskDescription As String = ""
        Public DomainToDomainTrustUserAccounts_Enabled_ReportLink As String = ""
        Public lstDomainToDomainTrustUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public DomainToDomainTrustUserAccounts_Disabled As Integer = 0
        Public DomainToDomainTrustUserAccounts_Disabled_Risk As Integer = 0
        Public DomainToDomainTrustUserAccounts_Disabled_RiskDescription As String = ""
        Public DomainToDomainTrustUserAccounts_Disabled_ReportLink As String = ""
        Public lstDomainToDomainTrustUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public TrustedForKerberosDelegationUserAccounts_Enabled As Integer = 0
        Public TrustedForKerberosDelegationUserAccounts_Enabled_Risk As Integer = 0
        Public TrustedForKerberosDelegationUserAccounts_Enabled_RiskDescription As String = ""
        Public TrustedForKerberosDelegationUserAccounts_Enabled_ReportLink As String = ""
        Public lstTrustedForKerberosDelegationUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public TrustedForKerberosDelegationUserAccounts_Disabled As Integer = 0
        Public TrustedForKerberosDelegationUserAccounts_Disabled_Risk As Integer = 0
        Public TrustedForKerberosDelegationUserAccounts_Disabled_RiskDescription As String = ""
        Public TrustedForKerberosDelegationUserAccounts_Disabled_ReportLink As String = ""
        Public lstTrustedForKerberosDelegationUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public CantBeDelegatedUserAccounts_Enabled As Integer = 0
        Public CantBeDelegatedUserAccounts_Enabled_Risk As Integer = 0
        Public CantBeDelegatedUserAccounts_Enabled_RiskDescription As String = ""
        Public CantBeDelegatedUserAccounts_Enabled_ReportLink As String = ""
        Public lstCantBeDelegatedUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public CantBeDelegatedUserAccounts_Disabled As Integer = 0
        Public CantBeDelegatedUserAccounts_Disabled_Risk As Integer = 0
        Public CantBeDelegatedUserAccounts_Disabled_RiskDescription As String = ""
        Public CantBeDelegatedUserAccounts_Disabled_ReportLink As String = ""
        Public lstCantBeDelegatedUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public TrustedForDelegationByServiceUserAccounts_Enabled As Integer = 0
        Public TrustedForDelegationByServiceUserAccounts_Enabled_Risk As Integer = 0
        Public TrustedForDelegationByServiceUserAccounts_Enabled_RiskDescription As String = ""
        Public TrustedForDelegationByServiceUserAccounts_Enabled_ReportLink As String = ""
        Public lstTrustedForDelegationByServiceUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public TrustedForDelegationByServiceUserAccounts_Disabled As Integer = 0
        Public TrustedForDelegationByServiceUserAccounts_Disabled_Risk As Integer = 0
        Public TrustedForDelegationByServiceUserAccounts_Disabled_RiskDescription As String = ""
        Public TrustedForDelegationByServiceUserAccounts_Disabled_ReportLink As String = ""
        Public lstTrustedForDelegationByServiceUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public RequiresSmartCardLogOnUserAccounts_Enabled As Integer = 0
        Public RequiresSmartCardLogOnUserAccounts_Enabled_Risk As Integer = 0
        Public RequiresSmartCardLogOnUserAccounts_Enabled_RiskDescription As String = ""
        Public RequiresSmartCardLogOnUserAccounts_Enabled_ReportLink As String = ""
        Public lstRequiresSmartCardLogOnUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public RequiresSmartCardLogOnUserAccounts_Disabled As Integer = 0
        Public RequiresSmartCardLogOnUserAccounts_Disabled_Risk As Integer = 0
        Public RequiresSmartCardLogOnUserAccounts_Disabled_RiskDescription As String = ""
        Public RequiresSmartCardLogOnUserAccounts_Disabled_ReportLink As String = ""
        Public lstRequiresSmartCardLogOnUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public KerberosPreAuthenticationDisabledUserAccounts_Enabled As Integer = 0
        Public KerberosPreAuthenticationDisabledUserAccounts_Enabled_Risk As Integer = 0
        Public KerberosPreAuthenticationDisabledUserAccounts_Enabled_RiskDescription As String = ""
        Public KerberosPreAuthenticationDisabledUserAccounts_Enabled_ReportLink As String = ""
        Public lstKerberosPreAuthenticationDisabledUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public KerberosPreAuthenticationDisabledUserAccounts_Disabled As Integer = 0
        Public KerberosPreAuthenticationDisabledUserAccounts_Disabled_Risk As Integer = 0
        Public KerberosPreAuthenticationDisabledUserAccounts_Disabled_RiskDescription As String = ""
        Public KerberosPreAuthenticationDisabledUserAccounts_Disabled_ReportLink As String = ""
        Public lstKerberosPreAuthenticationDisabledUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public AllowedDialInUserAccounts_Enabled As Integer = 0
        Public AllowedDialInUserAccounts_Enabled_Risk As Integer = 0
        Public AllowedDialInUserAccounts_Enabled_RiskDescription As String = ""
        Public AllowedDialInUserAccounts_Enabled_ReportLink As String = ""
        Public lstAllowedDialInUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public AllowedDialInUserAccounts_Disabled As Integer = 0
        Public AllowedDialInUserAccounts_Disabled_Risk As Integer = 0
        Public AllowedDialInUserAccounts_Disabled_RiskDescription As String = ""
        Public AllowedDialInUserAccounts_Disabled_ReportLink As String = ""
        Public lstAllowedDialInUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public NotAllowedDialInUserAccounts_Enabled As Integer = 0
        Public NotAllowedDialInUserAccounts_Enabled_Risk As Integer = 0
        Public NotAllowedDialInUserAccounts_Enabled_RiskDescription As String = ""
        Public NotAllowedDialInUserAccounts_Enabled_ReportLink As String = ""
        Public lstNotAllowedDialInUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public NotAllowedDialInUserAccounts_Disabled As Integer = 0
        Public NotAllowedDialInUserAccounts_Disabled_Risk As Integer = 0
        Public NotAllowedDialInUserAccounts_Disabled_RiskDescription As String = ""
        Public NotAllowedDialInUserAccounts_Disabled_ReportLink As String = ""
        Public lstNotAllowedDialInUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public PasswordNotRequiredUserAccounts_Enabled As Integer = 0
        Public PasswordNotRequiredUserAccounts_Enabled_Risk As Integer = 0
        Public PasswordNotRequiredUserAccounts_Enabled_RiskDescription As String = ""
        Public PasswordNotRequiredUserAccounts_Enabled_ReportLink As String = ""
        Public lstPasswordNotRequiredUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public PasswordNotRequiredUserAccounts_Disabled As Integer = 0
        Public PasswordNotRequiredUserAccounts_Disabled_Risk As Integer = 0
        Public PasswordNotRequiredUserAccounts_Disabled_RiskDescription As String = ""
        Public PasswordNotRequiredUserAccounts_Disabled_ReportLink As String = ""
        Public lstPasswordNotRequiredUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public UserCanNotChangePasswordUserAccounts_Enabled As Integer = 0
        Public UserCanNotChangePasswordUserAccounts_Enabled_Risk As Integer = 0
        Public UserCanNotChangePasswordUserAccounts_Enabled_RiskDescription As String = ""
        Public UserCanNotChangePasswordUserAccounts_Enabled_ReportLink As String = ""
        Public lstUserCanNotChangePasswordUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public UserCanNotChangePasswordUserAccounts_Disabled As Integer = 0
        Public UserCanNotChangePasswordUserAccounts_Disabled_Risk As Integer = 0
        Public UserCanNotChangePasswordUserAccounts_Disabled_RiskDescription As String = ""
        Public UserCanNotChangePasswordUserAccounts_Disabled_ReportLink As String = ""
        Public lstUserCanNotChangePasswordUserAccounts_Disabled As New List(Of ClassUserAttributes)
        Public PasswordEncryptedInReversibleFormUserAccounts_Enabled As Integer = 0
        Public PasswordEncryptedInReversibleFormUserAccounts_Enabled_Risk As Integer = 0
        Public PasswordEncryptedInReversibleFormUserAccounts_Enabled_RiskDescription As String = ""
        Public PasswordEncryptedInReversibleFormUserAccounts_Enabled_ReportLink As String = ""
        Public lstPasswordEncryptedInReversibleFormUserAccounts_Enabled As New List(Of ClassUserAttributes)
        Public PasswordEncryptedInReversibleFormUserAccounts_Disabled As Integer = 0
        Public PasswordEncryptedInReversibleFormUserAccounts_Disabled_Risk As Integer = 0
        Public PasswordEncryptedInReversibleFormUserAccounts_Disabled_RiskDescription As String = ""
        Public PasswordEncryptedInReversibleFormUserAccounts_Disabled_ReportLink As String = ""
        Public lstPasswordEncryptedInReversibleFormUserAccounts_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Uses the same enabled/disabled five-member layout, but one object holds one bucket, so a set
    ''' of account types is a list of these. Its count and risk fields have no initializer and still
    ''' start at 0, being Integers.
    ''' </summary>
    Public Class ClassSamAccounType
        Public AccountType_Code As String
        Public AccountType_Description As String
        Public AccountType_Enabled As Integer
        Public AccountType_Enabled_Risk As Integer
        Public AccountType_Enabled_RiskDescription As String = ""
        Public AccountType_Enabled_ReportLink As String = ""
        Public lstAccountType_Enabled As New List(Of ClassUserAttributes)
        Public AccountType_Disabled As Integer
        Public AccountType_Disabled_Risk As Integer
        Public AccountType_Disabled_RiskDescription As String = ""
        Public AccountType_Disabled_ReportLink As String = ""
        Public lstAccountType_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' One instance per expiration period, laid out like ClassSamAccounType.
    ''' </summary>
    Public Class ClassUserAccountExpiration
        Public UserAccountExpiration_Period As String
        Public UserAccountExpiration_Description As String
        Public UserAccountExpiration_Enabled As Integer
        Public UserAccountExpiration_Enabled_Risk As Integer
        Public UserAccountExpiration_Enabled_RiskDescription As String = ""
        Public UserAccountExpiration_Enabled_ReportLink As String = ""
        Public lstUserAccountExpiration_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountExpiration_Disabled As Integer
        Public UserAccountExpiration_Disabled_Risk As Integer
        Public UserAccountExpiration_Disabled_RiskDescription As String = ""
        Public UserAccountExpiration_Disabled_ReportLink As String = ""
        Public lstUserAccountExpiration_Disabled As New List(Of ClassUserAttributes)
    End Class
    Public Class ClassUserAccountLastLogOn
        Public UserAccountLastLogOn_Period As String
        Public UserAccountLastLogOn_Description As String
        Public UserAccountLastLogOn_Enabled As Integer
        Public UserAccountLastLogOn_Enabled_Risk As Integer
        Public UserAccountLastLogOn_Enabled_RiskDescription As String = ""
        Public UserAccountLastLogOn_Enabled_ReportLink As String = ""
        Public lstUserAccountLastLogOn_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountLastLogOn_Disabled As Integer
        Public UserAccountLastLogOn_Disabled_Risk As Integer
        Public UserAccountLastLogOn_Disabled_RiskDescription As String = ""
        Public UserAccountLastLogOn_Disabled_ReportLink As String = ""
        Public lstUserAccountLastLogOn_Disabled As New List(Of ClassUserAttributes)
    End Class

    ''' <summary>
    ''' From here on, the description, risk-text and link Strings have no "" initializer, so they
    ''' are Nothing until set. Calling .Length or .Trim on them then throws NullReferenceException,
    ''' while VB's &amp; and = treat Nothing as an empty string.
    ''' </summary>
    Public Class ClassUserAccountLogOnHours
        Public UserAccountLogOnHours_Description As String
        Public UserAccountLogOnHours_Enabled As Integer
        Public UserAccountLogOnHours_Enabled_Risk As Integer
        Public UserAccountLogOnHours_Enabled_RiskDescription As String
        Public UserAccountLogOnHours_Enabled_ReportLink As String
        Public lstUserAccountLogOnHours_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountLogOnHours_Disabled As Integer
        Public UserAccountLogOnHours_Disabled_Risk As Integer
        Public UserAccountLogOnHours_Disabled_RiskDescription As String
        Public UserAccountLogOnHours_Disabled_ReportLink As String
        Public lstUserAccountLogOnHours_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' The two Booleans qualify the period bucket: whether the password expires at all, and whether
    ''' an expiration date is set.
    ''' </summary>
    Public Class ClassUserAccountPasswordExpires
        Public UserAccountPasswordExpires_PasswordExpires As Boolean
        Public UserAccountPasswordExpires_ExpirationDateSet As Boolean
        Public UserAccountPasswordExpires_Period As String
        Public UserAccountPasswordExpires_Description As String
        Public UserAccountPasswordExpires_Enabled As Integer
        Public UserAccountPasswordExpires_Enabled_Risk As Integer
        Public UserAccountPasswordExpires_Enabled_RiskDescription As String
        Public UserAccountPasswordExpires_Enabled_ReportLink As String
        Public lstUserAccountPasswordExpires_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountPasswordExpires_Disabled As Integer
        Public UserAccountPasswordExpires_Disabled_Risk As Integer
        Public UserAccountPasswordExpires_Disabled_RiskDescription As String
        Public UserAccountPasswordExpires_Disabled_ReportLink As String
        Public lstUserAccountPasswordExpires_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' In Active Directory, a pwdLastSet of 0 means the password must be changed at the next
    ''' log-on. That case is flagged here apart from Period, as is an attribute that was never set.
    ''' </summary>
    Public Class ClassUserAccountPasswordLastSet
        Public UserAccountPasswordLastSet_ChangePWDNextLogon As Boolean
        Public UserAccountPasswordLastSet_AttributeNotSet As Boolean
        Public UserAccountPasswordLastSet_Period As String
        Public UserAccountPasswordLastSet_Description As String
        Public UserAccountPasswordLastSet_Enabled As Integer
        Public UserAccountPasswordLastSet_Enabled_Risk As Integer
        Public UserAccountPasswordLastSet_Enabled_RiskDescription As String
        Public UserAccountPasswordLastSet_Enabled_ReportLink As String
        Public lstUserAccountPasswordLastSet_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountPasswordLastSet_Disabled As Integer
        Public UserAccountPasswordLastSet_Disabled_Risk As Integer
        Public UserAccountPasswordLastSet_Disabled_RiskDescription As String
        Public UserAccountPasswordLastSet_Disabled_ReportLink As String
        Public lstUserAccountPasswordLastSet_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Unlike the other bucket classes, this one carries separate description texts for enabled and
    ''' disabled accounts in addition to the shared one.
    ''' </summary>
    Public Class ClassUserAccountFailedLogOnAttempt
        Public UserAccountFailedLogOnAttempt_Period As String
        Public UserAccountFailedLogOnAttempt_Description As String
        Public UserAccountFailedLogOnAttempt_Description_Enabled As String
        Public UserAccountFailedLogOnAttempt_Description_Disabled As String
        Public UserAccountFailedLogOnAttempt_Enabled As Integer
        Public UserAccountFailedLogOnAttempt_Enabled_Risk As Integer
        Public UserAccountFailedLogOnAttempt_Enabled_RiskDescription As String
        Public UserAccountFailedLogOnAttempt_Enabled_ReportLink As String
        Public lstUserAccountFailedLogOnAttempt_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountFailedLogOnAttempt_Disabled As Integer
        Public UserAccountFailedLogOnAttempt_Disabled_Risk As Integer
        Public UserAccountFailedLogOnAttempt_Disabled_RiskDescription As String
        Public UserAccountFailedLogOnAttempt_Disabled_ReportLink As String
        Public lstUserAccountFailedLogOnAttempt_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' One instance per attribute name, counting the accounts that leave that attribute empty.
    ''' </summary>
    Public Class ClassUserAccountUnfilledAttributes
        Public UserAccountUnfilledAttributes_Attribute As String
        Public UserAccountUnfilledAttributes_Description As String
        Public UserAccountUnfilledAttributes_Enabled As Integer
        Public UserAccountUnfilledAttributes_Enabled_Risk As Integer
        Public UserAccountUnfilledAttributes_Enabled_RiskDescription As String
        Public UserAccountUnfilledAttributes_Enabled_ReportLink As String
        Public lstUserAccountUnfilledAttributes_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountUnfilledAttributes_Disabled As Integer
        Public UserAccountUnfilledAttributes_Disabled_Risk As Integer
        Public UserAccountUnfilledAttributes_Disabled_RiskDescription As String
        Public UserAccountUnfilledAttributes_Disabled_ReportLink As String
        Public lstUserAccountUnfilledAttributes_Disabled As New List(Of ClassUserAttributes)
    End Class
    Public Class ClassUserAccountCreated
        Public UserAccountCreated_Period As String
        Public UserAccountCreated_Description As String
        Public UserAccountCreated_Enabled As Integer
        Public UserAccountCreated_Enabled_Risk As Integer
        Public UserAccountCreated_Enabled_RiskDescription As String
        Public UserAccountCreated_Enabled_ReportLink As String
        Public lstUserAccountCreated_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountCreated_Disabled As Integer
        Public UserAccountCreated_Disabled_Risk As Integer
        Public UserAccountCreated_Disabled_RiskDescription As String
        Public UserAccountCreated_Disabled_ReportLink As String
        Public lstUserAccountCreated_Disabled As New List(Of ClassUserAttributes)
    End Class

    Public Class ClassUserAccountChanged
        Public UserAccountChanged_Period As String
        Public UserAccountChanged_Description As String
        Public UserAccountChanged_Enabled As Integer
        Public UserAccountChanged_Enabled_Risk As Integer
        Public UserAccountChanged_Enabled_RiskDescription As String
        Public UserAccountChanged_Enabled_ReportLink As String
        Public lstUserAccountChanged_Enabled As New List(Of ClassUserAttributes)
        Public UserAccountChanged_Disabled As Integer
        Public UserAccountChanged_Disabled_Risk As Integer
        Public UserAccountChanged_Disabled_RiskDescription As String
        Public UserAccountChanged_Disabled_ReportLink As String
        Public lstUserAccountChanged_Disabled As New List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Carries one test's risk as a pair, one for enabled and one for disabled accounts, matching
    ''' the _Enabled_Risk and _Disabled_Risk fields above. Both levels start at 0.
    ''' </summary>
    Public Class ClassRiskLevelAndDescription
        Public TestRiskLevel_Enabled As Integer = 0
        Public TestRiskDescription_Enabled As String = ""
        Public TestRiskLevel_Disabled As Integer = 0
        Public TestRiskDescription_Disabled As String = ""
    End Class
    ''' <summary>
    ''' Links a schema class name to its ID and to the number of inventoried objects of that class,
    ''' starting at 0.
    ''' </summary>
    Public Class ClassSchemaObjects
        Public SchemaClassName As String = ""
        Public IDSchemaClass As Integer = 0
        Public ClassDescription As String = ""
        Public NumADObjects As Integer = 0
    End Class

    ''' <summary>
    ''' ClasseNumber, AttributeNumber, TestNumber and the risk levels are Strings, so they sort as
    ''' text, with "10" before "9", and must be converted before any numeric comparison. IsVisible
    ''' starts False.
    ''' </summary>
    Public Class PCTVTestResultNodes
        Public tvParentNode As TreeNode
        Public tvNode As TreeNode
        Public ObjectStatus As String
        Public ClasseNumber As String
        Public AttributeNumber As String
        Public AttributeRiskLevel As String
        Public TestNumber As String
        Public TestRiskLevel As String
        Public TestResult As Integer
        Public IsVisible As Boolean

    End Class


    ''' <summary>
    ''' Each Total/Present pair forms one progress measure: with TotalNumberOfDCObjects at 600 and
    ''' PresentNumberOfDCObjects at 150, progress is 150 / 600 = 25 %. A zero Total gives NaN or
    ''' Infinity with / and throws DivideByZeroException with \. These are Integers, while the
    ''' module-level counters are Longs.
    ''' </summary>
    Public Class ClassInventoryStats

        Public TotalNumberOfForests As Integer = 0
        Public PresentNumberOfForests As Integer = 0
        Public TotalNumberOfForestDomains As Integer = 0
        Public PresentNumberOfForestDomains As Integer = 0
        Public TotalNumberOfDomainDCs As Integer = 0
        Public PresentNumberOfDomainDCs As Integer = 0
        Public TotalNumberOfDCClasses As Integer = 0
        Public PresentNumberOfDCClasses As Integer = 0
        Public MaxTotalNumberOfDCObjects As Integer = 0
        Public TotalNumberOfDCObjects As Integer = 0
        Public PresentNumberOfDCObjects As Integer = 0
        Public TotalNumberOfObjectsAttributes As Integer = 0
        Public PresentNumberOfObjectsAttributes As Integer = 0
        Public TotalNumberOfAttributeValues As Integer = 0
        Public PresentNumberOfAttributeValues As Integer = 0

    End Class

    ''' <summary>
    ''' Implements the non-generic IComparer, the type that TreeView.TreeViewNodeSorter accepts.
    ''' Friend limits its use to this assembly.
    ''' </summary>
    Friend Class SortNodesByName
        Implements IComparer

        ''' <summary>
        ''' Orders by Name, the node key, not the displayed Text, using String.Compare's
        ''' culture-sensitive, case-sensitive rules. Characters are compared in turn, so Domain10
        ''' sorts before Domain9, and a Nothing name sorts before any other. CType throws
        ''' InvalidCastException if either argument is not a TreeNode.
        ''' </summary>
        Public Function Compare(ObjNodeX As Object, ObjNodeY As Object) As Integer Implements IComparer.Compare
            Dim TvObjNodeX As TreeNode = CType(ObjNodeX, TreeNode)
            Dim TvObjNodeY As TreeNode = CType(ObjNodeY, TreeNode)
            Return String.Compare(TvObjNodeX.Name, TvObjNodeY.Name)
        End Function

    End Class

End Module
