' Declares the data-holding classes behind the user report: summary containers that hold lists of
' bucket objects, and the bucket classes themselves. Each bucket pairs a period or status key with
' an enabled half and a disabled half. Each half carries a count, a risk level, a risk
' description, a report link and the list of user attribute records it counted. The shown Get
' functions in UsersExecutiveSummary build a fixed list of buckets, then walk the users. For each
' user they find the bucket whose key matches, then raise its count and add the user to the
' matching list, so each count equals its list's length. The classes here declare no methods; all
' their state is in public fields.
Imports Microsoft.Data.Sqlite
Partial Public Module PublicVariables

#Region "User Information Variables"

#Region "Users Executive Summary"

    ''' <summary>
    ''' Aggregate for the executive summary. Every list field is created at declaration, so callers
    ''' can add to a new instance without first assigning the lists; the numeric fields start at
    ''' zero by default. It declares the same SAM account type, password expiry, not-required and
    ''' password-last-set fields as UsersAccountConfigurationDetails, but as separate fields, so
    ''' filling one object does not fill the other.
    ''' </summary>
    Public Class UsersExecutiveSummaryDetails
        Public TotalUsers As Integer
        ''' <summary>
        ''' Enabled and Disabled are Double while the two percentage fields are Integer, so any code
        ''' that derives a percentage from them has to convert the result to Integer.
        ''' </summary>
        Public Enabled As Double
        Public Disabled As Double
        Public Percentage_Enabled As Integer
        Public Percentage_Disabled As Integer
        Public lstUserStatus As List(Of String) = New List(Of String)

        ''' <summary>
        ''' Typed to hold bucket lists of the shape that GetUserAccountChangedInformation and
        ''' GetUserAccountCreatedInformation return, one entry per period.
        ''' </summary>
        Public lstUserAccountChanged As List(Of ClassUserAccountChanged) = New List(Of ClassUserAccountChanged)
        Public lstUserAccountCreated As List(Of ClassUserAccountCreated) = New List(Of ClassUserAccountCreated)

        ''' <summary>
        ''' Expiry, staleness, activity and last-logon buckets share the same enabled/disabled
        ''' layout as the created and changed buckets.
        ''' </summary>
        Public lstUserAccountExpires As List(Of ClassUserAccountExpires) = New List(Of ClassUserAccountExpires)
        Public lstUserAccountStale As List(Of ClassUserAccountStale) = New List(Of ClassUserAccountStale)
        Public lstUserAccountActive As List(Of ClassUserAccountActive) = New List(Of ClassUserAccountActive)
        Public lstUserAccountLastLogOn As List(Of ClassUserAccountLastLogOn) = New List(Of ClassUserAccountLastLogOn)


        ''' <summary>
        ''' Account-type breakdown and password totals, held alongside the period buckets of the
        ''' summary.
        ''' </summary>
        Public lstSamAccounType As List(Of ClassSamAccounType) = New List(Of ClassSamAccounType)
        Public TotalPasswordExpire As Integer
        Public TotalNotRequired As Integer
        Public lstUserAccountPasswordExpires As List(Of ClassUserAccountPasswordExpires) = New List(Of ClassUserAccountPasswordExpires)


        ''' <summary>
        ''' Password-last-set buckets and bad password counts complete the summary; like the other
        ''' lists they start empty rather than Nothing.
        ''' </summary>
        Public lstUserAccountPasswordLastSet As List(Of ClassUserAccountPasswordLastSet) = New List(Of ClassUserAccountPasswordLastSet)
        Public lstBadPasswordCount As List(Of ClassBadPasswordCount) = New List(Of ClassBadPasswordCount)

    End Class
    ''' <summary>
    ''' One age bucket for the time since an account last changed. _Period is the key that the
    ''' classifier matches exactly with Find. Its text must equal one of the strings the classifier
    ''' produces: "&lt;= 1", "&lt;= 7", "&lt;= 30", "&lt;= 90", "&lt;= 180", "&gt; 180" or "Not
    ''' Set". _Description is only the display label.
    ''' </summary>
    Public Class ClassUserAccountChanged
        Public UserAccountChanged_Period As String
        Public UserAccountChanged_Description As String
        Public UserAccountChanged_Enabled As Integer
        Public UserAccountChanged_Enabled_Risk As String
        Public UserAccountChanged_Enabled_RiskDescription As String
        Public UserAccountChanged_Enabled_ReportLink As String
        ''' <summary>
        ''' Unlike the summary lists, the two user lists in the bucket classes are not created at
        ''' declaration and stay Nothing until assigned. GetUserAccountChangedInformation assigns
        ''' empty lists in each initializer; any other creator must do the same before calling Add.
        ''' </summary>
        Public lstUserAccountChanged_Enabled As List(Of ClassUserAttributes)
        ''' <summary>
        ''' The classifier raises this count in the same branch that adds the user to
        ''' lstUserAccountChanged_Disabled, so the two stay equal.
        ''' </summary>
        Public UserAccountChanged_Disabled As Integer
        Public UserAccountChanged_Disabled_Risk As String
        Public UserAccountChanged_Disabled_RiskDescription As String
        Public UserAccountChanged_Disabled_ReportLink As String
        Public lstUserAccountChanged_Disabled As List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Creation-age bucket; the Risk and RiskDescription fields of both halves are copied from a
    ''' GetTestRiskLevel lookup when GetUserAccountCreatedInformation builds the bucket.
    ''' </summary>
    Public Class ClassUserAccountCreated
        Public UserAccountCreated_Period As String
        Public UserAccountCreated_Description As String
        Public UserAccountCreated_Enabled As Integer
        Public UserAccountCreated_Enabled_Risk As String
        Public UserAccountCreated_Enabled_RiskDescription As String
        Public UserAccountCreated_Enabled_ReportLink As String
        Public lstUserAccountCreated_Enabled As List(Of ClassUserAttributes)
        Public UserAccountCreated_Disabled As Integer
        Public UserAccountCreated_Disabled_Risk As String
        Public UserAccountCreated_Disabled_RiskDescription As String
        Public UserAccountCreated_Disabled_ReportLink As String
        Public lstUserAccountCreated_Disabled As List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Expiry bucket with the same period key and enabled/disabled halves as the age buckets.
    ''' </summary>
    Public Class ClassUserAccountExpires
        Public UserAccountExpires_Period As String
        Public UserAccountExpires_Description As String
        Public UserAccountExpires_Enabled As Integer
        Public UserAccountExpires_Enabled_Risk As String
        Public UserAccountExpires_Enabled_RiskDescription As String
        Public UserAccountExpires_Enabled_ReportLink As String
        Public lstUserAccountExpires_Enabled As List(Of ClassUserAttributes)
        Public UserAccountExpires_Disabled As Integer
        Public UserAccountExpires_Disabled_Risk As String
        Public UserAccountExpires_Disabled_RiskDescription As String
        Public UserAccountExpires_Disabled_ReportLink As String
        Public lstUserAccountExpires_Disabled As List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Staleness bucket with the same layout; its user lists also start as Nothing.
    ''' </summary>
    Public Class ClassUserAccountStale
        Public UserAccountStale_Period As String
        Public UserAccountStale_Description As String
        Public UserAccountStale_Enabled As Integer
        Public UserAccountStale_Enabled_Risk As String
        Public UserAccountStale_Enabled_RiskDescription As String
        Public UserAccountStale_Enabled_ReportLink As String
        Public lstUserAccountStale_Enabled As List(Of ClassUserAttributes)
        Public UserAccountStale_Disabled As Integer
        Public UserAccountStale_Disabled_Risk As String
        Public UserAccountStale_Disabled_RiskDescription As String
        Public UserAccountStale_Disabled_ReportLink As String
        Public lstUserAccountStale_Disabled As List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Activity bucket with the same layout.
    ''' </summary>
    Public Class ClassUserAccountActive
        Public UserAccountActive_Period As String
        Public UserAccountActive_Description As String
        Public UserAccountActive_Enabled As Integer
        Public UserAccountActive_Enabled_Risk As String
        Public UserAccountActive_Enabled_RiskDescription As String
        Public UserAccountActive_Enabled_ReportLink As String
        Public lstUserAccountActive_Enabled As List(Of ClassUserAttributes)
        Public UserAccountActive_Disabled As Integer
        Public UserAccountActive_Disabled_Risk As String
        Public UserAccountActive_Disabled_RiskDescription As String
        Public UserAccountActive_Disabled_ReportLink As String
        Public lstUserAccountActive_Disabled As List(Of ClassUserAttributes)
    End Class

    ''' <summary>
    ''' Declares the same fields, under the same names, as ClassUserAccountLastLogOn. The two are
    ''' distinct types, so a list of one cannot hold instances of the other.
    ''' </summary>
    Public Class ClassUserAccountLastLogOnByDays
        Public UserAccountLastLogOn_Period As String
        Public UserAccountLastLogOn_Description As String
        Public UserAccountLastLogOn_Enabled As Integer
        Public UserAccountLastLogOn_Enabled_Risk As String
        Public UserAccountLastLogOn_Enabled_RiskDescription As String
        Public UserAccountLastLogOn_Enabled_ReportLink As String
        Public lstUserAccountLastLogOn_Enabled As List(Of ClassUserAttributes)
        Public UserAccountLastLogOn_Disabled As Integer
        Public UserAccountLastLogOn_Disabled_Risk As String
        Public UserAccountLastLogOn_Disabled_RiskDescription As String
        Public UserAccountLastLogOn_Disabled_ReportLink As String
        Public lstUserAccountLastLogOn_Disabled As List(Of ClassUserAttributes)
    End Class
    ''' <summary>
    ''' Last-logon bucket; this is the type the summary's lstUserAccountLastLogOn list holds.
    ''' </summary>
    Public Class ClassUserAccountLastLogOn
        Public UserAccountLastLogOn_Period As String
        Public UserAccountLastLogOn_Description As String
        Public UserAccountLastLogOn_Enabled As Integer
        Public UserAccountLastLogOn_Enabled_Risk As String
        Public UserAccountLastLogOn_Enabled_RiskDescription As String
        Public UserAccountLastLogOn_Enabled_ReportLink As String
        Public lstUserAccountLastLogOn_Enabled As List(Of ClassUserAttributes)
        Public UserAccountLastLogOn_Disabled As Integer
        Public UserAccountLastLogOn_Disabled_Risk As String
        Public UserAccountLastLogOn_Disabled_RiskDescription As String
        Public UserAccountLastLogOn_Disabled_ReportLink As String
        Public lstUserAccountLastLogOn_Disabled As List(Of ClassUserAttributes)
    End Class

#End Region

#Region "Users Account Configuration"

    ''' <summary>
    ''' Account configuration container whose lists are all created at declaration.
    ''' </summary>
    Public Class UsersAccountConfigurationDetails
        Public lstSamAccounType As List(Of ClassSamAccounType) = New List(Of ClassSamAccounType)
        Public TotalPasswordExpire As Integer
        Public TotalNotRequired As Integer
        Public lstUserAccountPasswordExpires As List(Of ClassUserAccountPasswordExpires) = New List(Of ClassUserAccountPasswordExpires)
        Public lstUserAccountPasswordLastSet As List(Of ClassUserAccountPasswordLastSet) = New List(Of ClassUserAccountPasswordLastSet)
    End Class
    ''' <summary>
    ''' Pairs a SAM account type label with an integer value for that type.
    ''' </summary>
    Public Class ClassSamAccounType
        Public SamAccounType_Type As String
        Public SamAccounType As Integer
    End Class

    ''' <summary>
    ''' Keyed by _ConfiguredStatus instead of a period, but otherwise has the same enabled/disabled
    ''' halves as the age buckets, with both user lists left Nothing until assigned.
    ''' </summary>
    Public Class ClassUserAccountPasswordExpires
        Public UserAccountPasswordExpires_ConfiguredStatus As String
        Public UserAccountPasswordExpires_Enabled As Integer
        Public UserAccountPasswordExpires_Enabled_Risk As String
        Public UserAccountPasswordExpires_Enabled_RiskDescription As String
        Public UserAccountPasswordExpires_Enabled_ReportLink As String
        Public lstUserAccountPasswordExpires_Enabled As List(Of ClassUserAttributes)
        Public UserAccountPasswordExpires_Disabled As Integer
        Public UserAccountPasswordExpires_Disabled_Risk As String
        Public UserAccountPasswordExpires_Disabled_RiskDescription As String
        Public UserAccountPasswordExpires_Disabled_ReportLink As String
        Public lstUserAccountPasswordExpires_Disabled As List(Of ClassUserAttributes)
    End Class

    ''' <summary>
    ''' Password-age bucket keyed by _Period, laid out like the created and changed buckets.
    ''' </summary>
    Public Class ClassUserAccountPasswordLastSet
        Public UserAccountPasswordLastSet_Period As String
        Public UserAccountPasswordLastSet_Description As String
        Public UserAccountPasswordLastSet_Enabled As Integer
        Public UserAccountPasswordLastSet_Enabled_Risk As String
        Public UserAccountPasswordLastSet_Enabled_RiskDescription As String
        Public UserAccountPasswordLastSet_Enabled_ReportLink As String
        Public lstUserAccountPasswordLastSet_Enabled As List(Of ClassUserAttributes)
        Public UserAccountPasswordLastSet_Disabled As Integer
        Public UserAccountPasswordLastSet_Disabled_Risk As String
        Public UserAccountPasswordLastSet_Disabled_RiskDescription As String
        Public UserAccountPasswordLastSet_Disabled_ReportLink As String
        Public lstUserAccountPasswordLastSet_Disabled As List(Of ClassUserAttributes)
    End Class

    ''' <summary>
    ''' Group membership container; the two group-name lists and the per-group list are all created
    ''' at declaration.
    ''' </summary>
    Public Class UsersAccountConfigurationDetailsGroupMembership
        Public lstProtectedPrivilegedADGroups As List(Of String) = New List(Of String)
        Public lstDangerousADGroups As List(Of String) = New List(Of String)
        Public lstUserAccountMemberOf As List(Of ClassUserAccountMemberOf) = New List(Of ClassUserAccountMemberOf)

    End Class

    ''' <summary>
    ''' Per-group counts. _MemberUsers is explicitly set to 0, which is also the default the other
    ''' Integer fields receive. lstUserAccountMemberOf is not created at declaration and is Nothing
    ''' until assigned.
    ''' </summary>
    Public Class ClassUserAccountMemberOf
        Public UserAccountMemberOf_GroupName As String
        Public UserAccountMemberOf_MemberUsers As Integer = 0
        Public UserAccountMemberOf_MemberComputer As Integer
        Public UserAccountMemberOf_higherGroup As Integer
        Public UserAccountMemberOf_Distribution As Integer
        Public UserAccountMemberOf_Disabled As Integer
        Public UserAccountMemberOf_ReportLink As String
        Public lstUserAccountMemberOf As List(Of ClassUserAttributes)
    End Class

    ''' <summary>
    ''' Reduced per-group record holding only the group name and its user count, starting at 0.
    ''' </summary>
    Public Class ClassUserAccountMemberOfMultiGroupsByGroup
        Public UserAccountMemberOf_GroupName As String
        Public UserAccountMemberOf_MemberUsers As Integer = 0
    End Class

#End Region

#End Region

End Module
