' Stand-in for the Windows directory client (System.DirectoryServices.ActiveDirectory): forest,
' domains and domain controllers worked out from the server's root DSE and its configuration
' partition. This machine is not joined to a domain: AD_DC_DOMAIN names the domain it counts as
' joined to, with AD_DC_USER/AD_DC_PASSWORD as the logged-on account; every domain or DC name
' connects to AD_DC_SERVER.
Imports System.Collections.Generic
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices.ActiveDirectory

    ''' <summary>
    ''' Only Forest is defined here; the library's enum also has Domain (0), DirectoryServer,
    ''' ConfigurationSet and ApplicationPartition.
    ''' </summary>
    Public Enum DirectoryContextType
        Forest = 1
    End Enum

    Public Enum ForestMode
        Unknown = -1
        Windows2000Forest = 0
        Windows2003InterimForest = 1
        Windows2003Forest = 2
        Windows2008Forest = 3
        Windows2008R2Forest = 4
        Windows8Forest = 5
        Windows2012R2Forest = 6
        Windows2016Forest = 7
    End Enum

    Public Enum DomainMode
        Unknown = -1
        Windows2000MixedDomain = 0
        Windows2000NativeDomain = 1
        Windows2003InterimDomain = 2
        Windows2003Domain = 3
        Windows2008Domain = 4
        Windows2008R2Domain = 5
        Windows8Domain = 6
        Windows2012R2Domain = 7
        Windows2016Domain = 8
    End Enum

    Public Enum ActiveDirectoryRole
        SchemaRole = 0
        NamingRole = 1
        PdcRole = 2
        RidRole = 3
        InfrastructureRole = 4
    End Enum

    ''' <summary>
    ''' This exception carries only a message. The library's exception also has Type and Name
    ''' properties naming the object that was not found.
    ''' </summary>
    Public Class ActiveDirectoryObjectNotFoundException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class ActiveDirectoryOperationException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class DirectoryContext
        ''' <summary>
        ''' contextType is neither checked nor kept, and name is always used as a host to connect
        ''' to. The library's Forest.GetForest throws ArgumentException for a context whose type is
        ''' not Forest or DirectoryServer.
        ''' </summary>
        Public Sub New(contextType As DirectoryContextType, name As String, username As String, password As String)
            Me.Name = name
            Me.UserName = username
            Me.Password = password
        End Sub

        Friend ReadOnly Name As String
        Friend ReadOnly UserName As String
        Friend ReadOnly Password As String
    End Class

    ''' <summary>What the forest's objects share: the connection and the root DSE's naming contexts.</summary>
    Friend Class ForestInfo
        Public ReadOnly Conn As DsConnection
        Public ReadOnly UserName As String
        Public ReadOnly Password As String
        Public ReadOnly ConfigDn As String
        Public ReadOnly SchemaDn As String
        Public ReadOnly RootDomainDn As String

        Public Sub New(name As String, user As String, password As String)
            Conn = Ds.Connect(name, user, password)
            UserName = user
            Me.Password = password
            Dim root As LdapEntry = Ds.RootDse(Conn)
            ConfigDn = Ds.FirstValue(root, "configurationNamingContext")
            SchemaDn = Ds.FirstValue(root, "schemaNamingContext")
            RootDomainDn = Ds.FirstValue(root, "rootDomainNamingContext")
        End Sub

        Public ReadOnly Property PartitionsDn As String
            Get
                Return "CN=Partitions," & ConfigDn
            End Get
        End Property

        Public Function Find(baseDn As String, scope As Integer, filter As String, ParamArray attrs As String()) As List(Of LdapEntry)
            Return Ds.Search(Conn, baseDn, scope, filter, attrs, 1000)
        End Function

        Public Function Read(dn As String, ParamArray attrs As String()) As LdapEntry
            Return Ds.Read(Conn, dn, attrs)
        End Function

        ''' <summary>The crossRef objects of the forest's domains.</summary>
        Public Function DomainCrossRefs(filter As String) As List(Of LdapEntry)
            Dim crossRefs As New List(Of LdapEntry)
            For Each e As LdapEntry In Find(PartitionsDn, LdapConnection.SCOPE_ONE, "(&(objectClass=crossRef)" & filter & ")", "nCName", "dnsRoot", "systemFlags", "trustParent")
                If (CInt(Ds.Signed32(Long.Parse("0" & Ds.FirstValue(e, "systemFlags")))) And 2) <> 0 Then crossRefs.Add(e)
            Next
            Return crossRefs
        End Function

        Public Function DomainByNc(nc As String) As Domain
            Dim found As List(Of LdapEntry) = DomainCrossRefs("(nCName=" & nc & ")")
            If found.Count = 0 Then Return Nothing
            Return New Domain(Me, found(0))
        End Function

        ''' <summary>The DC whose NTDS Settings object has this DN (as fSMORoleOwner and fromServer give it).</summary>
        Public Function ControllerOf(ntdsDn As String) As DomainController
            Return New DomainController(Me, ntdsDn)
        End Function

        Public Function RoleOwner(dn As String) As DomainController
            Return ControllerOf(Ds.FirstValue(Read(dn, "fSMORoleOwner"), "fSMORoleOwner"))
        End Function
    End Class

    Public Class Forest
        Friend ReadOnly Info As ForestInfo

        Friend Sub New(forestInfo As ForestInfo)
            Info = forestInfo
        End Sub

        Public Shared Function GetForest(context As DirectoryContext) As Forest
            Return New Forest(New ForestInfo(context.Name, context.UserName, context.Password))
        End Function

        Public Shared Function GetCurrentForest() As Forest
            If Ds.Setting("AD_DC_DOMAIN") = "" Then Throw New ActiveDirectoryOperationException("Current security context is not associated with an Active Directory domain or forest.")
            Return New Forest(New ForestInfo(Ds.Setting("AD_DC_DOMAIN"), Nothing, Nothing))
        End Function

        Public ReadOnly Property Name As String
            Get
                Return Ds.DnsName(Info.RootDomainDn)
            End Get
        End Property

        Public ReadOnly Property RootDomain As Domain
            Get
                Return Info.DomainByNc(Info.RootDomainDn)
            End Get
        End Property

        ''' <summary>
        ''' The collection is built anew from a directory search on every read, so two reads give
        ''' distinct Domain objects. The library's Forest fills Domains once and returns that cached
        ''' collection afterwards.
        ''' </summary>
        Public ReadOnly Property Domains As DomainCollection
            Get
                Dim result As New DomainCollection
                For Each e As LdapEntry In Info.DomainCrossRefs("")
                    result.Add(New Domain(Info, e))
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property ForestModeLevel As Integer
            Get
                Return CInt("0" & Ds.FirstValue(Info.Read(Info.PartitionsDn, "msDS-Behavior-Version"), "msDS-Behavior-Version"))
            End Get
        End Property

        Public ReadOnly Property ForestMode As ForestMode
            Get
                Dim level As Integer = ForestModeLevel
                Return If(level <= 7, CType(level, ForestMode), ForestMode.Unknown)
            End Get
        End Property

        Public ReadOnly Property GlobalCatalogs As GlobalCatalogCollection
            Get
                Dim result As New GlobalCatalogCollection
                For Each e As LdapEntry In Info.Find("CN=Sites," & Info.ConfigDn, LdapConnection.SCOPE_SUB, "(objectClass=nTDSDSA)", "options")
                    If (CInt("0" & Ds.FirstValue(e, "options")) And 1) <> 0 Then result.Add(New GlobalCatalog(Info, e.DN))
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property ApplicationPartitions As ApplicationPartitionCollection
            Get
                Dim result As New ApplicationPartitionCollection
                For Each e As LdapEntry In Info.Find(Info.PartitionsDn, LdapConnection.SCOPE_ONE, "(objectClass=crossRef)", "nCName", "dnsRoot", "systemFlags")
                    Dim flags As Integer = CInt(Ds.Signed32(Long.Parse("0" & Ds.FirstValue(e, "systemFlags"))))
                    Dim nc As String = Ds.FirstValue(e, "nCName")
                    If (flags And 1) <> 0 AndAlso (flags And 2) = 0 AndAlso Not nc.Equals(Info.ConfigDn, StringComparison.OrdinalIgnoreCase) AndAlso Not nc.Equals(Info.SchemaDn, StringComparison.OrdinalIgnoreCase) Then
                        result.Add(New ApplicationPartition(Ds.FirstValue(e, "dnsRoot")))
                    End If
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property Schema As ActiveDirectorySchema
            Get
                Return New ActiveDirectorySchema(Info.SchemaDn)
            End Get
        End Property

        Public ReadOnly Property SchemaRoleOwner As DomainController
            Get
                Return Info.RoleOwner(Info.SchemaDn)
            End Get
        End Property

        Public ReadOnly Property NamingRoleOwner As DomainController
            Get
                Return Info.RoleOwner(Info.PartitionsDn)
            End Get
        End Property

        Public ReadOnly Property Sites As ReadOnlySiteCollection
            Get
                Dim result As New ReadOnlySiteCollection
                For Each e As LdapEntry In Info.Find("CN=Sites," & Info.ConfigDn, LdapConnection.SCOPE_ONE, "(objectClass=site)", "cn")
                    result.Add(New ActiveDirectorySite(Ds.RdnValue(e.DN)))
                Next
                Return result
            End Get
        End Property

    End Class

    Public Class Domain
        Friend ReadOnly Info As ForestInfo
        Private ReadOnly crossRefDn As String
        Private ReadOnly nc As String
        Private ReadOnly trustParent As String

        Friend Sub New(forestInfo As ForestInfo, crossRef As LdapEntry)
            Info = forestInfo
            crossRefDn = crossRef.DN
            nc = Ds.FirstValue(crossRef, "nCName")
            Name = Ds.FirstValue(crossRef, "dnsRoot")
            trustParent = Ds.FirstValue(crossRef, "trustParent")
        End Sub

        ''' <summary>The domain this machine counts as joined to (AD_DC_DOMAIN), seen with the
        ''' logged-on account.</summary>
        Public Shared Function GetComputerDomain() As Domain
            Dim name As String = Ds.Setting("AD_DC_DOMAIN")
            Const notJoined As String = "The local computer is not joined to a domain or the domain cannot be contacted."
            If name = "" Then Throw New ActiveDirectoryObjectNotFoundException(notJoined)
            Dim joined As New ForestInfo(name, Nothing, Nothing)
            Dim found As List(Of LdapEntry) = joined.DomainCrossRefs("(dnsRoot=" & name & ")")
            If found.Count = 0 Then Throw New ActiveDirectoryObjectNotFoundException(notJoined)
            Return New Domain(joined, found(0))
        End Function

        Public ReadOnly Property Name As String

        Public ReadOnly Property Forest As Forest
            Get
                Return New Forest(Info)
            End Get
        End Property

        Public ReadOnly Property Parent As Domain
            Get
                If trustParent = "" Then Return Nothing
                Return Info.DomainByNc(Ds.FirstValue(Info.Read(trustParent, "nCName"), "nCName"))
            End Get
        End Property

        Public ReadOnly Property Children As DomainCollection
            Get
                Dim result As New DomainCollection
                For Each e As LdapEntry In Info.DomainCrossRefs("(trustParent=" & crossRefDn & ")")
                    result.Add(New Domain(Info, e))
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property DomainControllers As DomainControllerCollection
            Get
                Dim result As New DomainControllerCollection
                For Each e As LdapEntry In Info.Find("CN=Sites," & Info.ConfigDn, LdapConnection.SCOPE_SUB, "(&(objectClass=nTDSDSA)(|(hasMasterNCs=" & nc & ")(msDS-hasDomainNCs=" & nc & ")))", "cn")
                    result.Add(Info.ControllerOf(e.DN))
                Next
                Return result
            End Get
        End Property

        Public ReadOnly Property DomainModeLevel As Integer
            Get
                Return CInt("0" & Ds.FirstValue(Info.Read(nc, "msDS-Behavior-Version"), "msDS-Behavior-Version"))
            End Get
        End Property

        Public ReadOnly Property DomainMode As DomainMode
            Get
                Dim level As Integer = DomainModeLevel
                If level = 0 Then
                    Dim mixed As String = Ds.FirstValue(Info.Read(nc, "ntMixedDomain"), "ntMixedDomain")
                    Return If(mixed = "1", DomainMode.Windows2000MixedDomain, DomainMode.Windows2000NativeDomain)
                End If
                Return If(level <= 7, CType(level + 1, DomainMode), DomainMode.Unknown)
            End Get
        End Property

        Public ReadOnly Property PdcRoleOwner As DomainController
            Get
                Return Info.RoleOwner(nc)
            End Get
        End Property

        Public ReadOnly Property RidRoleOwner As DomainController
            Get
                Return Info.RoleOwner("CN=RID Manager$,CN=System," & nc)
            End Get
        End Property

        Public ReadOnly Property InfrastructureRoleOwner As DomainController
            Get
                Return Info.RoleOwner("CN=Infrastructure," & nc)
            End Get
        End Property

    End Class

    Public Class DomainController
        Friend ReadOnly Info As ForestInfo
        Private ReadOnly ntdsDn As String
        Private ReadOnly ntds As LdapEntry
        ' Read by the program through reflection, under these names.
        Private ReadOnly cachedComputerObjectName As String
        Private ReadOnly cachedServerObjectName As String
        Private ReadOnly cachedSiteObjectName As String

        Friend Sub New(forestInfo As ForestInfo, ntdsSettingsDn As String)
            Info = forestInfo
            ntdsDn = ntdsSettingsDn
            ntds = Info.Read(ntdsDn, "options", "hasMasterNCs", "msDS-hasMasterNCs", "hasPartialReplicaNCs")
            cachedServerObjectName = Ds.ParentDn(ntdsDn)
            cachedSiteObjectName = Ds.ParentDn(Ds.ParentDn(cachedServerObjectName))
            Dim server As LdapEntry = Info.Read(cachedServerObjectName, "dNSHostName", "serverReference")
            Name = Ds.FirstValue(server, "dNSHostName")
            cachedComputerObjectName = Ds.FirstValue(server, "serverReference")
        End Sub

        ''' <summary>The DC's DNS name.</summary>
        Public ReadOnly Property Name As String

        Public ReadOnly Property Forest As Forest
            Get
                Return New Forest(Info)
            End Get
        End Property

        ''' <summary>The domain whose naming context holds the DC's computer object.</summary>
        Public ReadOnly Property Domain As Domain
            Get
                Dim best As LdapEntry = Nothing
                For Each e As LdapEntry In Info.DomainCrossRefs("")
                    Dim nc As String = Ds.FirstValue(e, "nCName")
                    If cachedComputerObjectName.EndsWith("," & nc, StringComparison.OrdinalIgnoreCase) AndAlso (best Is Nothing OrElse nc.Length > Ds.FirstValue(best, "nCName").Length) Then best = e
                Next
                Return If(best Is Nothing, Nothing, New Domain(Info, best))
            End Get
        End Property

        Private Function OwnRootDse() As LdapEntry
            Return Ds.RootDse(Ds.Connect(Name, Info.UserName, Info.Password))
        End Function

        Public ReadOnly Property CurrentTime As DateTime
            Get
                Return Ds.ParseTime(Ds.FirstValue(OwnRootDse(), "currentTime"))
            End Get
        End Property

        Public ReadOnly Property HighestCommittedUsn As Long
            Get
                Return Long.Parse(Ds.FirstValue(OwnRootDse(), "highestCommittedUSN"))
            End Get
        End Property

        ''' <summary>The address the DC's name leads to (the host AD_DC_SERVER names).</summary>
        Public ReadOnly Property IPAddress As String
            Get
                Dim host As String = Ds.Setting("AD_DC_SERVER")
                If host = "" Then host = Name
                For Each address As Net.IPAddress In Net.Dns.GetHostAddresses(host)
                    If address.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then Return address.ToString
                Next
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property OSVersion As String
            Get
                Return Ds.FirstValue(Info.Read(cachedComputerObjectName, "operatingSystem"), "operatingSystem")
            End Get
        End Property

        Public ReadOnly Property SiteName As String
            Get
                Return Ds.RdnValue(cachedSiteObjectName)
            End Get
        End Property

        Public ReadOnly Property Roles As ActiveDirectoryRoleCollection
            Get
                Dim result As New ActiveDirectoryRoleCollection
                Dim domainNc As String = ""
                Dim ownDomain As Domain = Domain
                For Each e As LdapEntry In Info.DomainCrossRefs("")
                    If ownDomain IsNot Nothing AndAlso Ds.FirstValue(e, "dnsRoot") = ownDomain.Name Then domainNc = Ds.FirstValue(e, "nCName")
                Next
                Dim holders As New List(Of KeyValuePair(Of ActiveDirectoryRole, String)) From {
                    New KeyValuePair(Of ActiveDirectoryRole, String)(ActiveDirectoryRole.SchemaRole, Info.SchemaDn),
                    New KeyValuePair(Of ActiveDirectoryRole, String)(ActiveDirectoryRole.NamingRole, Info.PartitionsDn)}
                If domainNc <> "" Then
                    holders.Add(New KeyValuePair(Of ActiveDirectoryRole, String)(ActiveDirectoryRole.PdcRole, domainNc))
                    holders.Add(New KeyValuePair(Of ActiveDirectoryRole, String)(ActiveDirectoryRole.RidRole, "CN=RID Manager$,CN=System," & domainNc))
                    holders.Add(New KeyValuePair(Of ActiveDirectoryRole, String)(ActiveDirectoryRole.InfrastructureRole, "CN=Infrastructure," & domainNc))
                End If
                For Each holder As KeyValuePair(Of ActiveDirectoryRole, String) In holders
                    If Ds.FirstValue(Info.Read(holder.Value, "fSMORoleOwner"), "fSMORoleOwner").Equals(ntdsDn, StringComparison.OrdinalIgnoreCase) Then result.Add(holder.Key)
                Next
                Return result
            End Get
        End Property

        ''' <summary>Connections this DC replicates from.</summary>
        Public ReadOnly Property InboundConnections As ReplicationConnectionCollection
            Get
                Dim result As New ReplicationConnectionCollection
                For Each e As LdapEntry In Info.Find(ntdsDn, LdapConnection.SCOPE_ONE, "(objectClass=nTDSConnection)", "fromServer")
                    result.Add(New ReplicationConnection(Info.ControllerOf(Ds.FirstValue(e, "fromServer")).Name, Name))
                Next
                Return result
            End Get
        End Property

        ''' <summary>Connections other DCs replicate from this one.</summary>
        Public ReadOnly Property OutboundConnections As ReplicationConnectionCollection
            Get
                Dim result As New ReplicationConnectionCollection
                For Each e As LdapEntry In Info.Find("CN=Sites," & Info.ConfigDn, LdapConnection.SCOPE_SUB, "(&(objectClass=nTDSConnection)(fromServer=" & ntdsDn & "))", "cn")
                    result.Add(New ReplicationConnection(Name, Info.ControllerOf(Ds.ParentDn(e.DN)).Name))
                Next
                Return result
            End Get
        End Property

        ''' <summary>The DNs of the partitions the DC holds.</summary>
        Public ReadOnly Property Partitions As ReadOnlyStringCollection
            Get
                Dim result As New ReadOnlyStringCollection
                For Each attr As String In {"hasMasterNCs", "msDS-hasMasterNCs", "hasPartialReplicaNCs"}
                    For Each dn As String In Ds.AllValues(ntds, attr)
                        If Not result.Contains(dn) Then result.Add(dn)
                    Next
                Next
                Return result
            End Get
        End Property

        Public Function IsGlobalCatalog() As Boolean
            Return (CInt("0" & Ds.FirstValue(ntds, "options")) And 1) <> 0
        End Function

    End Class

    Public Class GlobalCatalog
        Inherits DomainController

        Friend Sub New(forestInfo As ForestInfo, ntdsSettingsDn As String)
            MyBase.New(forestInfo, ntdsSettingsDn)
        End Sub
    End Class

    Public Class ApplicationPartition
        Friend Sub New(partitionName As String)
            Name = partitionName
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public Class ActiveDirectorySchema
        Friend Sub New(schemaDn As String)
            Name = schemaDn
        End Sub
        ''' <summary>The schema partition's DN.</summary>
        Public ReadOnly Property Name As String
    End Class

    Public Class ActiveDirectorySite
        Friend Sub New(siteName As String)
            Name = siteName
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public Class ReplicationConnection
        Friend Sub New(source As String, destination As String)
            SourceServer = source
            DestinationServer = destination
        End Sub
        Public ReadOnly Property SourceServer As String
        Public ReadOnly Property DestinationServer As String
    End Class

    ''' <summary>
    ''' Like the other collections in this file except DomainControllerCollection, this one has no
    ''' typed indexer, IndexOf or CopyTo, which the library's collections all offer. Items can be
    ''' reached only by enumerating or through Count.
    ''' </summary>
    Public Class DomainCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As Domain)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class DomainControllerCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As DomainController)
            InnerList.Add(item)
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As DomainController
            Get
                Return DirectCast(InnerList(index), DomainController)
            End Get
        End Property
    End Class

    Public Class GlobalCatalogCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As GlobalCatalog)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class ApplicationPartitionCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As ApplicationPartition)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class ReadOnlySiteCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As ActiveDirectorySite)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class ReplicationConnectionCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As ReplicationConnection)
            InnerList.Add(item)
        End Sub
    End Class

    Public Class ActiveDirectoryRoleCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As ActiveDirectoryRole)
            InnerList.Add(item)
        End Sub
    End Class

    ''' <summary>
    ''' Contains is Friend here, while the library's ReadOnlyStringCollection makes it public. It
    ''' matches items with ArrayList.Contains, which is an exact, case-sensitive string comparison.
    ''' </summary>
    Public Class ReadOnlyStringCollection
        Inherits ReadOnlyCollectionBase
        Friend Sub Add(item As String)
            InnerList.Add(item)
        End Sub
        Friend Function Contains(item As String) As Boolean
            Return InnerList.Contains(item)
        End Function
    End Class

End Namespace
