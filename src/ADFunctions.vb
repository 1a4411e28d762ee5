' Reads Active Directory forest, domain, domain controller and object data through
' System.DirectoryServices, turns each value into text and stores it through InsertRecords,
' SelectRecords and UpdateRecords. The forest getters read a module-level forest object. The
' domain walk fills two lists, one of domains and one of their database IDs, kept aligned by
' index; the controller walk then reads both by index and fills its own aligned pair of name and
' ID lists. ReadADObjectAtributtes handles one object at a time: for each property it takes a
' syntax list from GetObjectAttibuteSyntax, formats the value with GetValPropVIII, and stores the
' name, the value and the syntax list together. Getters return "No Access!" instead of throwing,
' while procedures log their failures with InsertErrorLog. Password expiration and lock state use
' module-level policy values set when a domainDNS object is read, so a domain's object has to be
' read before its accounts for those results to reflect its policy.
Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.Principal

''' <summary>
''' The members share module-level state: objForestToinventory, the domain and controller lists,
''' lngMaxPwdAge, lngDomainLockoutDurationInSeconds and lstHashSetAttributeNames. Their results
''' therefore depend on the order in which they are called, not only on their arguments.
''' </summary>
Module ADFunctions

#Region "Public Forest Functions"
    ' ***************************************************************************************************************************************************
    ' Get and set the Forest Private Variables
    ' ***************************************************************************************************************************************************

    Public Function GetForestToInventory_UserIsLoggedON() As Forest
        ' Uses the forest of the account the process runs under. On failure the exception is
        ' logged and Nothing is returned, so a caller has to test for Nothing before reading any
        ' forest property from the result.
        Dim objForest As Forest = Nothing

        Try
            objForest = System.DirectoryServices.ActiveDirectory.Forest.GetCurrentForest()
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return objForest
    End Function

    ''' <summary>
    ''' Binds to the forest named by module-level strDomainToInventory, using the credentials in
    ''' strUserLDAPToInventory and strPasswdUserLDAPToInventory instead of the current account. As
    ''' in the logged-on variant, a failure is logged and Nothing is returned.
    ''' </summary>
    Public Function GetForestToInventory_LoggONToAForest() As Forest
        Dim objForest As Forest = Nothing
        Dim objForestContext As DirectoryContext

        Try
            objForestContext = New DirectoryContext(DirectoryContextType.Forest, strDomainToInventory, strUserLDAPToInventory, strPasswdUserLDAPToInventory)
            objForest = System.DirectoryServices.ActiveDirectory.Forest.GetForest(objForestContext)
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return objForest
    End Function

    ' ***************************************************************************************************************************************************
    ' Get and set the Forest Variables
    ' ***************************************************************************************************************************************************
    Public Function GetForestName() As String
        ' Every forest getter reads module-level objForestToinventory. If that object is Nothing
        ' or the directory call fails, the exception is swallowed and "No Access!" is returned.
        ' That text then reaches the database like any ordinary value.
        Dim strForestName As String

        Try
            strForestName = objForestToinventory.Name
        Catch exc As Exception
            strForestName = "No Access!"
        End Try

        Return strForestName
    End Function

    Public Function GetForestApplicationPartitions() As String
        ' Each partition name is followed by ";", so two partitions give "A;B;" and none gives an
        ' empty string. If a failure happens part way through, the names gathered so far are
        ' discarded and "No Access!" is returned. The global catalog and site lists below work the
        ' same way.
        Dim strForestApplicationPartitions As String = ""

        Try
            For Each objApplicationPartition As ApplicationPartition In objForestToinventory.ApplicationPartitions
                strForestApplicationPartitions = strForestApplicationPartitions + objApplicationPartition.Name + ";"
            Next
        Catch exc As Exception
            strForestApplicationPartitions = "No Access!"
        End Try

        Return strForestApplicationPartitions
    End Function

    Public Function GetForestMode() As String
        Dim strForestMode As String

        Try
            ' ToString on the ForestMode enum stores the member name. GetForestModeLevel stores
            ' the integer level instead, so the two columns hold different forms of the same
            ' setting.
            strForestMode = objForestToinventory.ForestMode.ToString()
        Catch exc As Exception
            strForestMode = "No Access!"
        End Try

        Return strForestMode
    End Function

    Public Function GetForestModeLevel() As String
        Dim strForestModeLevel As String

        Try
            ' ForestModeLevel is an integer property, so this result is a number in text form, not
            ' an enum name.
            strForestModeLevel = objForestToinventory.ForestModeLevel.ToString()
        Catch exc As Exception
            strForestModeLevel = "No Access!"
        End Try

        Return strForestModeLevel
    End Function

    Public Function GetForestGlobalCatalogs() As String
        Dim strForestGlobalCatalogs As String = ""

        Try
            ' The names come from the forest-wide global catalog collection, which is enumerated
            ' live from the directory on each call.
            For Each objForestGSs As GlobalCatalog In objForestToinventory.GlobalCatalogs
                strForestGlobalCatalogs = strForestGlobalCatalogs + objForestGSs.Name + ";"
            Next
        Catch exc As Exception
            strForestGlobalCatalogs = "No Access!"
        End Try

        Return strForestGlobalCatalogs
    End Function

    Public Function GetForestNamingRoleOwnerName() As String
        Dim strForestNamingRoleOwnerName As String

        Try
            ' Only the Name of the role-owner controller is kept. The schema role owner getter
            ' below does the same.
            strForestNamingRoleOwnerName = objForestToinventory.NamingRoleOwner.Name
        Catch exc As Exception
            strForestNamingRoleOwnerName = "No Access!"
        End Try

        Return strForestNamingRoleOwnerName
    End Function

    Public Function GetForestRootDomainName() As String
        Dim strForestRootDomainName As String

        Try
            ' RootDomain is the first domain of the forest. Only its DNS name is stored.
            strForestRootDomainName = objForestToinventory.RootDomain.Name
        Catch exc As Exception
            strForestRootDomainName = "No Access!"
        End Try

        Return strForestRootDomainName
    End Function

    Public Function GetForestSchemaName() As String
        Dim strForestSchemaName As String

        Try
            strForestSchemaName = objForestToinventory.Schema.Name
        Catch exc As Exception
            strForestSchemaName = "No Access!"
        End Try

        Return strForestSchemaName
    End Function

    Public Function GetForestSchemaRoleOwnerName() As String
        Dim strForestSchemaRoleOwner As String

        Try
            strForestSchemaRoleOwner = objForestToinventory.SchemaRoleOwner.Name
        Catch exc As Exception
            strForestSchemaRoleOwner = "No Access!"
        End Try

        Return strForestSchemaRoleOwner
    End Function

    Public Function GetForestSites() As String
        Dim strForestSites As String = ""

        Try
            ' Site names use the same ";"-terminated joining as the partition list, and the same
            ' "No Access!" result on failure.
            For Each objForestSite As ActiveDirectorySite In objForestToinventory.Sites
                strForestSites = strForestSites + objForestSite.Name + ";"
            Next
        Catch exc As Exception
            strForestSites = "No Access!"
        End Try

        Return strForestSites
    End Function
#End Region

#Region "Public Domain Functions"
    ' ***************************************************************************************************************************************************
    ' Get the Forest Domains
    ' ***************************************************************************************************************************************************

    Sub GetDomainToInventoryFromForest()
        ' Walks the forest's domains in pre-order: each tree root first, then its children depth
        ' first through GetChildDomainsToInventory. A parent's record is therefore always inserted
        ' before its children's records. lstDomainToInventory and lstDomainIDToInventory gain one
        ' entry each per domain and stay aligned by index, which GetDomainControllersFromDomain
        ' depends on. One Try wraps the whole loop, so an exception on a root ends the walk for
        ' all remaining roots after it is logged.
        Dim objForestDomains As DomainCollection
        Dim objDomain As Domain

        Try
            objForestDomains = objForestToinventory.Domains
            For Each objDomain In objForestDomains
                ' The forest lists every domain; a child domain is reached from its tree's root
                ' through the recursion below.
                If objDomain.Parent IsNot Nothing Then Continue For
                Call InsertRecords.InsertDomainInformationRecord(objDomain)
                lstDomainToInventory.Add(objDomain)

                ' GetIDDomain takes no arguments and is called right after the insert. Keep the
                ' insert and this call adjacent, because this ID is paired by index with the
                ' domain just added to lstDomainToInventory.
                lstDomainIDToInventory.Add(SelectRecords.GetIDDomain)

                ' Counts every inventoried domain, roots here and children in the recursion, for
                ' the run statistics.
                clPresentInventoryStats.PresentNumberOfForestDomains += 1

                Call GetChildDomainsToInventory(objDomain)
            Next
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", exc)
        End Try
    End Sub

    ''' <summary>
    ''' Handles one level below objDomain and repeats the root loop's insert, list, ID and counter
    ''' steps, so both lists stay aligned. The Try is per call: a failure ends the remaining
    ''' children at this level only, and the caller's loop carries on with its next domain.
    ''' Recursion depth equals the depth of the domain tree.
    ''' </summary>
    Sub GetChildDomainsToInventory(ByVal objDomain As Domain)
        Dim objChildDomain As Domain

        Try
            For Each objChildDomain In objDomain.Children
                Call InsertRecords.InsertDomainInformationRecord(objChildDomain)
                lstDomainToInventory.Add(objChildDomain)
                lstDomainIDToInventory.Add(SelectRecords.GetIDDomain)

                clPresentInventoryStats.PresentNumberOfForestDomains += 1

                Call GetChildDomainsToInventory(objChildDomain)
            Next
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", exc)
        End Try
    End Sub

    ' ***************************************************************************************************************************************************
    ' Get and set the Domain to Inventory
    ' ***************************************************************************************************************************************************

    Public Function GetDomainName(ByVal objDomain As Domain) As String
        ' The domain getters take the Domain directly and, like the forest getters, turn any
        ' failure into "No Access!" rather than throwing.
        Dim strDomainName As String

        Try
            strDomainName = objDomain.Name
        Catch exc As Exception
            strDomainName = "No Access!"
        End Try

        Return strDomainName
    End Function

    Public Function GetDomainMode(ByVal objDomain As Domain) As String
        Dim strDomainMode As String

        Try
            ' Stores the DomainMode enum member name. GetDomainModeLevel stores the integer level
            ' instead.
            strDomainMode = objDomain.DomainMode.ToString
        Catch exc As Exception
            strDomainMode = "No Access!"
        End Try

        Return strDomainMode
    End Function

    Public Function GetDomainModeLevel(ByVal objDomain As Domain) As String
        Dim strDomainModeLevel As String

        Try
            strDomainModeLevel = objDomain.DomainModeLevel.ToString
        Catch exc As Exception
            strDomainModeLevel = "No Access!"
        End Try

        Return strDomainModeLevel
    End Function

    Public Function GetDomainForest(ByVal objDomain As Domain) As String
        Dim strDomainForest As String

        Try
            strDomainForest = objDomain.Forest.Name
        Catch exc As Exception
            strDomainForest = "No Access!"
        End Try

        Return strDomainForest
    End Function

    Public Function GetInfrastructureRoleOwner(ByVal objDomain As Domain) As String
        Dim strInfrastructureRoleOwner As String

        Try
            ' Only the Name of the controller holding the role is stored. The PDC and RID getters
            ' below follow the same pattern.
            strInfrastructureRoleOwner = objDomain.InfrastructureRoleOwner.Name
        Catch exc As Exception
            strInfrastructureRoleOwner = "No Access!"
        End Try

        Return strInfrastructureRoleOwner
    End Function

    Public Function GetParentDomainName(ByVal objDomain As Domain) As String
        ' A root domain has no Parent, so it yields an empty string; "No Access!" appears only
        ' when reading the parent fails.
        Dim strParentDomainName As String = ""

        Try
            If Not IsNothing(objDomain.Parent) Then
                strParentDomainName = objDomain.Parent.Name
            End If
        Catch exc As Exception
            strParentDomainName = "No Access!"
        End Try

        Return strParentDomainName
    End Function

    Public Function GetParentDomainID(ByVal objDomain As Domain) As String
        ' Starts at "0", so a root domain stores 0 as its parent ID. For a child, the ID is looked
        ' up by the parent's name, which can succeed because the domain walk inserts parents
        ' before children. A failure yields "No Access!", so the result is not always numeric.
        Dim strParentDomainID As String = "0"

        Try
            If Not IsNothing(objDomain.Parent) Then
                strParentDomainID = SelectRecords.GetDomainIDByDomainName(objDomain.Parent.Name).ToString
            End If
        Catch exc As Exception
            strParentDomainID = "No Access!"
        End Try

        Return strParentDomainID
    End Function

    Public Function GetPdcRoleOwner(ByVal objDomain As Domain) As String
        Dim strPdcRoleOwner As String

        Try
            strPdcRoleOwner = objDomain.PdcRoleOwner.Name
        Catch exc As Exception
            strPdcRoleOwner = "No Access!"
        End Try

        Return strPdcRoleOwner
    End Function

    Public Function GetRidRoleOwner(ByVal objDomain As Domain) As String
        Dim strRidRoleOwner As String

        Try
            strRidRoleOwner = objDomain.RidRoleOwner.Name
        Catch exc As Exception
            strRidRoleOwner = "No Access!"
        End Try

        Return strRidRoleOwner
    End Function
#End Region

#Region "Public Domain Controller Functions"
    ' ***************************************************************************************************************************************************
    ' Get the Domain Controllers from one Domain
    ' ***************************************************************************************************************************************************
    Sub GetDomainControllersFromDomain()
        ' Reads lstDomainToInventory and lstDomainIDToInventory with the same index, so both must
        ' first have been filled together by GetDomainToInventoryFromForest. For each controller
        ' it sets strExecutionStatus, records the name, inserts the controller row under that
        ' domain's ID, and fetches the new row's ID by domain ID and name. This keeps
        ' lstOfDomainControllers and lstOfIDDomainController paired by index. An exception
        ' anywhere ends the whole walk after it is logged.
        Dim lngDomainTvIndex As Long
        Dim objDC As DomainController
        Dim strDCName As String

        Try
            For lngDomainTvIndex = 0 To lstDomainToInventory.Count - 1
                For Each objDC In lstDomainToInventory(lngDomainTvIndex).DomainControllers
                    ' GetDCName returns "No Access!" when the name cannot be read, and that text
                    ' is then used as the name in the insert and in the ID lookup below.
                    strDCName = GetDCName(objDC)
                    strExecutionStatus = "Getting DC: " + strDCName

                    Call lstOfDomainControllers.Add(strDCName)
                    Call InsertRecords.InsertDomainControllerInformationRecord(lstDomainIDToInventory(lngDomainTvIndex), objDC)
                    ' The ID is fetched back by the pair (domain ID, controller name), so two
                    ' controllers with the same name in one domain would resolve to the same
                    ' lookup.
                    Call lstOfIDDomainController.Add(SelectRecords.GetIDDomainControler(lstDomainIDToInventory(lngDomainTvIndex), strDCName))
                Next
            Next
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", exc)
        End Try
    End Sub

    ' ***************************************************************************************************************************************************
    ' Get and set the Domain Controller of one Domain
    ' ***************************************************************************************************************************************************
    Public Function GetDCName(ByVal objDomainController As DomainController) As String
        Dim strDCName As String

        Try
            strDCName = objDomainController.Name
        Catch exc As Exception
            strDCName = "No Access!"
        End Try

        Return strDCName
    End Function

    Public Function GetDCDomain(ByVal objDomainController As DomainController) As String
        Dim strDCDomain As String

        Try
            ' Domain.Name of the controller's own domain. Together with GetDCForest this lets a
            ' stored controller be matched to its domain and forest by name.
            strDCDomain = objDomainController.Domain.Name
        Catch exc As Exception
            strDCDomain = "No Access!"
        End Try

        Return strDCDomain
    End Function

    Public Function GetDCForest(ByVal objDomainController As DomainController) As String
        Dim strDCForest As String

        Try
            strDCForest = objDomainController.Forest.Name
        Catch exc As Exception
            strDCForest = "No Access!"
        End Try

        Return strDCForest
    End Function

    Public Function GetDCIPAddress(ByVal objDomainController As DomainController) As String
        Dim strDCIPAddress As String

        Try
            ' IPAddress is already text, as is OSVersion below, so these values are stored
            ' unchanged.
            strDCIPAddress = objDomainController.IPAddress
        Catch exc As Exception
            strDCIPAddress = "No Access!"
        End Try

        Return strDCIPAddress
    End Function

    Public Function GetDCOSVersion(ByVal objDomainController As DomainController) As String
        Dim strDCOSVersion As String

        Try
            strDCOSVersion = objDomainController.OSVersion
        Catch exc As Exception
            strDCOSVersion = "No Access!"
        End Try

        Return strDCOSVersion
    End Function

    Public Function GetDCCurrentTime(ByVal objDomainController As DomainController) As String
        Dim strDCCurrentTime As String

        Try
            ' CurrentTime is the controller's clock. Its ToString text goes through
            ' ConvertValueToUniversalDateTime before it is stored.
            strDCCurrentTime = ConvertValueToUniversalDateTime(objDomainController.CurrentTime.ToString)
        Catch exc As Exception
            strDCCurrentTime = "No Access!"
        End Try

        Return strDCCurrentTime
    End Function

    Public Function GetDCInboundConnections(ByVal objDomainController As DomainController) As String
        Dim strDCInBoundConnections As String = ""

        Try
            ' Each connection becomes "source --> destination;", so two inbound links give "DC1
            ' --> DC2;DC3 --> DC2;". Outbound connections use the same format.
            For Each objRepConnection As ReplicationConnection In objDomainController.InboundConnections
                strDCInBoundConnections = strDCInBoundConnections & objRepConnection.SourceServer & " --> " & objRepConnection.DestinationServer & ";"
            Next
        Catch exc As Exception
            strDCInBoundConnections = "No Access!"
        End Try

        Return strDCInBoundConnections
    End Function

    Public Function GetDCOutboundConnections(ByVal objDomainController As DomainController) As String
        Dim strDCOutBoundConnections As String = ""

        Try
            For Each objRepConnection As ReplicationConnection In objDomainController.OutboundConnections
                strDCOutBoundConnections = strDCOutBoundConnections + objRepConnection.SourceServer + " --> " + objRepConnection.DestinationServer + ";"
            Next
        Catch exc As Exception
            strDCOutBoundConnections = "No Access!"
        End Try

        Return strDCOutBoundConnections
    End Function

    Public Function GetDCPartitions(ByVal objDomainController As DomainController) As String
        Dim strDCPartitions As String = ""
        Dim objPartition As String

        Try
            ' The Partitions collection holds partition names as strings, and each one is followed
            ' by ";".
            For Each objPartition In objDomainController.Partitions
                strDCPartitions = strDCPartitions + objPartition + ";"
            Next
        Catch exc As Exception
            strDCPartitions = "No Access!"
        End Try

        Return strDCPartitions
    End Function

    Public Function GetDCRoles(ByVal objDomainController As DomainController) As String
        Dim strDCRoles As String = ""
        Dim objDCRole As ActiveDirectoryRole

        Try
            ' ToString on each ActiveDirectoryRole gives the enum member name, for example
            ' "PdcRole;RidRole;". A controller that holds no role stores an empty string.
            For Each objDCRole In objDomainController.Roles
                strDCRoles = strDCRoles + objDCRole.ToString + ";"
            Next
        Catch exc As Exception
            strDCRoles = "No Access!"
        End Try

        Return strDCRoles
    End Function

    Public Function GetDCSiteName(ByVal objDomainController As DomainController) As String
        Dim strDCSiteName As String

        Try
            strDCSiteName = objDomainController.SiteName
        Catch exc As Exception
            strDCSiteName = "No Access!"
        End Try

        Return strDCSiteName
    End Function

    Public Function GetDCHighestCommittedUsn(ByVal objDomainController As DomainController) As String
        Dim strDCHighestCommitedUsn As String

        Try
            ' HighestCommittedUsn is a Long, stored as its decimal digits.
            strDCHighestCommitedUsn = objDomainController.HighestCommittedUsn.ToString
        Catch exc As Exception
            strDCHighestCommitedUsn = "No Access!"
        End Try

        Return strDCHighestCommitedUsn
    End Function

    Public Function GetDCIsGlobalCatalog(ByVal objDomainController As DomainController) As String
        Dim strDCIsGlobalCatalog As String

        Try
            ' The Boolean is turned into the literal text "True" or "False", so every result of
            ' these getters is a String.
            If objDomainController.IsGlobalCatalog = True Then
                strDCIsGlobalCatalog = "True"
            Else
                strDCIsGlobalCatalog = "False"
            End If
        Catch exc As Exception
            strDCIsGlobalCatalog = "No Access!"
        End Try

        Return strDCIsGlobalCatalog
    End Function

    Public Function GetDCComputerObjectName(ByVal objDomainController As DomainController) As String
        Dim strDCComputerObjectName As String = ""
        Dim fldDCComputerObjectName As System.Reflection.FieldInfo

        Try
            ' Reads a non-public field of DomainController by name through reflection. If the
            ' field does not exist in the running framework, GetField returns Nothing and the
            ' result stays "". If the field exists but holds Nothing, the result is Nothing rather
            ' than "". The server and site object getters below follow the same pattern with their
            ' own field names.
            fldDCComputerObjectName = GetType(DomainController).GetField("cachedComputerObjectName", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetField Or System.Reflection.BindingFlags.Instance)

            If Not IsNothing(fldDCComputerObjectName) Then
                strDCComputerObjectName = fldDCComputerObjectName.GetValue(objDomainController)
            End If
        Catch exc As Exception
            strDCComputerObjectName = "No Access!"
        End Try

        Return strDCComputerObjectName
    End Function

    Public Function GetDCServerObjectName(ByVal objDomainController As DomainController) As String
        Dim strDCServerObjectName As String = ""
        Dim fldDCServerObjectName As System.Reflection.FieldInfo

        Try
            fldDCServerObjectName = GetType(DomainController).GetField("cachedServerObjectName", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetField Or System.Reflection.BindingFlags.Instance)

            If Not IsNothing(fldDCServerObjectName) Then
                strDCServerObjectName = fldDCServerObjectName.GetValue(objDomainController)
            End If
        Catch exc As Exception
            strDCServerObjectName = "No Access!"
        End Try

        Return strDCServerObjectName
    End Function

    Public Function GetDCSiteObjectName(ByVal objDomainController As DomainController) As String
        Dim strDCSiteObjectName As String = ""
        Dim fldDCSiteObjectName As System.Reflection.FieldInfo

        Try
            fldDCSiteObjectName = GetType(DomainController).GetField("cachedSiteObjectName", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.GetField Or System.Reflection.BindingFlags.Instance)

            If Not IsNothing(fldDCSiteObjectName) Then
                strDCSiteObjectName = fldDCSiteObjectName.GetValue(objDomainController)
            End If
        Catch exc As Exception
            strDCSiteObjectName = "No Access!"
        End Try

        Return strDCSiteObjectName
    End Function
#End Region

#Region "Public AD Object Functions"
    Public Function GetADObjectName(ByVal ADObject As DirectoryEntry) As String
        Dim strADObjectName As String

        Try
            ' The object getters below return "No Access!" on failure, matching the forest, domain
            ' and controller getters.
            strADObjectName = ADObject.Name
        Catch exc As Exception
            strADObjectName = "No Access!"
        End Try

        Return strADObjectName
    End Function

    Public Function GetADObjectPath(ByVal ADObject As DirectoryEntry) As String
        Dim strADObjectPath As String

        Try
            strADObjectPath = ADObject.Path
        Catch exc As Exception
            strADObjectPath = "No Access!"
        End Try

        Return strADObjectPath
    End Function

    Public Function GetADObjectSchemaClassName(ByVal ADObject As DirectoryEntry) As String
        Dim strADObjectSchemaClassName As String

        Try
            ' A Nothing class name is replaced by "NoSchemaClass". ReadADObjectAtributtes compares
            ' this value with "user" and "domainDNS" exactly, so case matters.
            strADObjectSchemaClassName = ADObject.SchemaClassName
            If strADObjectSchemaClassName Is Nothing Then
                strADObjectSchemaClassName = "NoSchemaClass"
            End If
        Catch exc As Exception
            strADObjectSchemaClassName = "No Access!"
        End Try

        Return strADObjectSchemaClassName
    End Function

    Public Function GetADUserName(ByVal ADObject As DirectoryEntry) As String
        Dim strADUserName As String

        Try
            ' DirectoryEntry.Name is the relative name including its prefix, for example "CN=Some
            ' User", not a logon name. Nothing becomes "NoUserName".
            strADUserName = ADObject.Name
            If strADUserName Is Nothing Then
                strADUserName = "NoUserName"
            End If
        Catch exc As Exception
            strADUserName = "No Access!"
        End Try

        Return strADUserName
    End Function

    Public Sub GetClassMandatoryAttributes(ByVal strADObjectSchemaClassName As String)
        Dim objADObjectSchema As DirectoryEntry
        Dim objADObjectSchemaAtribute As Object
        Dim objADObjectSchemaAtribute2 As Object
        Dim strADObjectSchema As String

        Try
            strADObjectSchema = "LDAP://cn=" & strADObjectSchemaClassName & "," & RootDSE.Properties("schemaNamingContext").Value.ToString
            If strADObjectSchemaClassName.ToUpper = "USER" Then
                objADObjectSchema = New DirectoryEntry(strADObjectSchema)

                If objADObjectSchema.Properties("mustContain").Count > 0 Then
                    For Each objADObjectSchemaAtribute In objADObjectSchema.Properties("mustContain")
                    Next
                End If

                If objADObjectSchema.Properties("systemMustContain").Count > 0 Then
                    For Each objADObjectSchemaAtribute2 In objADObjectSchema.Properties("systemMustContain")
                    Next
                End If
            End If
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", exc)
        End Try
    End Sub

    Public Function GetADObjectGuid(ByVal ADObject As DirectoryEntry) As String
        Dim strADObjectGuid As String

        Try
            ' Guid.ToString gives lowercase hex with dashes, and the upper-casing on the next line
            ' also applies to the failure text, which is stored as "NO ACCESS!".
            ' ReadADObjectAtributtes uses this string as the object key.
            strADObjectGuid = ADObject.Guid.ToString
        Catch exc As Exception
            strADObjectGuid = "No Access!"
        End Try
        strADObjectGuid = strADObjectGuid.ToUpper

        Return strADObjectGuid
    End Function

    Public Function GetADObjectParentGuid(ByVal ADObject As DirectoryEntry) As String
        Dim strADObjectGuid As String

        Try
            ' Any failure reading the parent or its GUID yields an empty string. The empty string
            ' passes through ToUpper unchanged.
            strADObjectGuid = ADObject.Parent.Guid.ToString
        Catch exc As Exception
            strADObjectGuid = ""
        End Try
        strADObjectGuid = strADObjectGuid.ToUpper

        Return strADObjectGuid
    End Function

    Public Function GetDomainToInventory() As String
        Dim objDomain As Domain
        Dim strDomainName As String = ""

        Try
            ' Uses the domain of the machine the program runs on, not strDomainToInventory. An
            ' empty string means the domain could not be read, and the error has been logged.
            objDomain = System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain()
            If Not IsNothing(objDomain) Then
                strDomainName = objDomain.Name
            End If
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return strDomainName
    End Function

    Public Function GetListOfDomainDC() As List(Of String)
        Dim lstDomainDC As New List(Of String)

        Try
            Dim objDomain As Domain = System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain()
            If Not IsNothing(objDomain) Then
                ' DomainControllers is indexed from 0, so the 1-based counter subtracts one. An
                ' empty collection skips the loop and returns an empty list.
                For intDCIndex As Integer = 1 To objDomain.DomainControllers.Count
                    lstDomainDC.Add(objDomain.DomainControllers(intDCIndex - 1).Name)
                Next
            End If
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return lstDomainDC
    End Function

    Public Function GetListOfDomainDCByQueryLDAP() As List(Of String)
        Dim lstDomainDC As New List(Of String)
        Dim objDomainEntry As DirectoryEntry
        Dim objDCSearcher As DirectorySearcher
        Dim objDCEntry As DirectoryEntry

        Try
            ' Binds to the domain root over LDAP with the inventory credentials and Secure
            ' authentication. DirectorySearcher's default subtree scope then finds every object
            ' whose primaryGroupID is 516.
            objDomainEntry = New DirectoryEntry("LDAP://" & strDomainToInventory, strUserLDAPToInventory, strPasswdUserLDAPToInventory, AuthenticationTypes.Secure)
            objDCSearcher = New DirectorySearcher(objDomainEntry) With {.Filter = "(primaryGroupID=516)"}

            For Each objSearchResult As SearchResult In objDCSearcher.FindAll()
                objDCEntry = objSearchResult.GetDirectoryEntry()
                If objDCEntry IsNot Nothing Then
                    ' DirectoryEntry.Name has the form "CN=name", so Substring(3) keeps only the
                    ' name after the "CN=" prefix.
                    lstDomainDC.Add(objDCEntry.Name.Substring(3))
                End If
            Next
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return lstDomainDC
    End Function
#End Region

#Region "AD Object Atributte Functions"
    ''' <summary>
    ''' Turns one property's values into a single string. The format is chosen from the syntax list
    ''' that GetObjectAttibuteSyntax builds: entry 2 is attributeSyntax, entry 3 oMSyntax, entry 4
    ''' the .NET type name, entry 0 the name and entry 1 the common name. The first argument is used
    ''' late-bound, so it must offer Value, Count, indexing and enumeration like a
    ''' PropertyValueCollection. When no format applies or an error occurs, entry 1 of the caller's
    ''' list is overwritten with "string".
    ''' </summary>
    Public Function GetValPropVIII(ByVal objParamPropertyObject As Object, ByVal strParamPropertyName As String, ByVal strParamPropertyDataType As List(Of String)) As String
        Dim strPropertyValue As String
        Dim intValueIndex As Integer
        Dim lngPropertyValue As Long = 0

        ' "NULL" marks that nothing has been formatted yet. It survives when Value is Nothing or
        ' when no branch matches, and it is replaced by a diagnostic text before the return.
        strPropertyValue = "NULL"
        Try
            If Not IsNothing(objParamPropertyObject.Value) Then
                ' VB gives And higher precedence than Or, so each "" And type pair is one clause.
                ' A property with no schema syntax lands here when its .NET type is System.String
                ' or System.Object[]. Multiple values are joined as "a;b;" with a trailing
                ' semicolon.
                If strParamPropertyDataType(2) = "2.5.5.1" Or strParamPropertyDataType(2) = "2.5.5.2" Or strParamPropertyDataType(2) = "2.5.5.3" Or strParamPropertyDataType(2) = "2.5.5.4" Or strParamPropertyDataType(2) = "2.5.5.5" Or strParamPropertyDataType(2) = "2.5.5.6" Or strParamPropertyDataType(2) = "2.5.5.12" Or strParamPropertyDataType(2) = "" And strParamPropertyDataType(4) = "System.String" Or strParamPropertyDataType(2) = "" And strParamPropertyDataType(4) = "System.Object[]" Then
                    ' With Count 1, Value is the single object. With more than one, Value is an
                    ' array indexed from 0, and each item is followed by ";", for example "a;b;".
                    If objParamPropertyObject.Count = 1 Then
                        strPropertyValue = objParamPropertyObject.Value.ToString
                    ElseIf objParamPropertyObject.Count > 1 Then
                        strPropertyValue = ""
                        For intValueIndex = 1 To objParamPropertyObject.Count
                            strPropertyValue = strPropertyValue & objParamPropertyObject.Value(intValueIndex - 1).ToString & ";"
                        Next
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.7" Then
                    ' Values of this syntax arrive either as strings or as COM objects. Strings
                    ' are joined like the text branch above. COM objects go one by one through
                    ' DecodeDnWithBinary, and only the DN text it returns is kept, each followed
                    ' by ";".
                    If strParamPropertyDataType(4) = "System.String" Then
                        If objParamPropertyObject.Count = 1 Then
                            strPropertyValue = objParamPropertyObject.Value.ToString
                        ElseIf objParamPropertyObject.Count > 1 Then
                            strPropertyValue = ""
                            For intValueIndex = 1 To objParamPropertyObject.Count
                                strPropertyValue = strPropertyValue & objParamPropertyObject.Value(intValueIndex - 1).ToString & ";"
                            Next
                        End If
                    Else
                        strPropertyValue = ""
                        For Each objDnWithBinary As Object In objParamPropertyObject
                            Dim strDnString As String = DecodeDnWithBinary(objDnWithBinary)
                            strPropertyValue = strPropertyValue & strDnString & ";"
                        Next
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.11" AndAlso strParamPropertyDataType(3) = 23 Or strParamPropertyDataType(2) = "" And strParamPropertyDataType(4) = "System.DateTime" Then
                    If TypeName(objParamPropertyObject.Value) = "Date" Then
                        strPropertyValue = ConvertValueToUniversalDateTime(objParamPropertyObject.Value.ToString)
                    Else
                        strPropertyValue = ConvertValueToUniversalDateTime(objParamPropertyObject.Value, 0)
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.11" AndAlso strParamPropertyDataType(3) = 24 Then
                    If objParamPropertyObject.Count = 1 Then
                        ' Under oMSyntax 24, every value goes through
                        ' ConvertValueToUniversalDateTime as text. Several values are joined with
                        ' ";" just as strings are.
                        strPropertyValue = ConvertValueToUniversalDateTime(objParamPropertyObject.Value.ToString)
                    ElseIf objParamPropertyObject.Count > 1 Then
                        strPropertyValue = ""
                        For intValueIndex = 1 To objParamPropertyObject.Count
                            strPropertyValue = strPropertyValue & ConvertValueToUniversalDateTime(objParamPropertyObject.Value(intValueIndex - 1).ToString) & ";"
                        Next
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.17" Then
                    ' Only the first value is read. Its bytes become the SID text form "S-1-...",
                    ' so a property holding several SIDs stores only the first.
                    strPropertyValue = New SecurityIdentifier(CType(objParamPropertyObject(0), Byte()), 0).ToString

                ElseIf strParamPropertyDataType(2) = "2.5.5.9" AndAlso strParamPropertyDataType(3) = 2 Or strParamPropertyDataType(2) = "" And strParamPropertyDataType(4) = "System.Int32" Then
                    strPropertyValue = objParamPropertyObject.Value.ToString

                ElseIf strParamPropertyDataType(2) = "2.5.5.9" AndAlso strParamPropertyDataType(3) = 10 Then
                    strPropertyValue = "---> EM FALTA !"

                ElseIf strParamPropertyDataType(2) = "2.5.5.10" AndAlso strParamPropertyDataType(3) = 4 Then
                    ' The name test is case-insensitive through ToUpper. A 16-byte value whose
                    ' name contains "GUID" is written in GUID layout through GetGUIDFromString.
                    ' Other octet strings become unbroken uppercase hex, so bytes 0A 1B give
                    ' "0A1B", and several values are joined with ";".
                    If strParamPropertyName.ToUpper.Contains("GUID") And objParamPropertyObject.Value.Length = 16 Then
                        strPropertyValue = GetGUIDFromString(BitConverter.ToString(CType(objParamPropertyObject.Value, Byte())).Replace("-", ""))
                    ElseIf objParamPropertyObject.Count = 1 Then
                        strPropertyValue = BitConverter.ToString(CType(objParamPropertyObject.Value, Byte())).Replace("-", "")
                    ElseIf objParamPropertyObject.Count > 1 Then
                        strPropertyValue = ""
                        For intValueIndex = 1 To objParamPropertyObject.Count
                            strPropertyValue = strPropertyValue & BitConverter.ToString(CType(objParamPropertyObject.Value(intValueIndex - 1), Byte())).Replace("-", "") & ";"
                        Next
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.10" AndAlso strParamPropertyDataType(3) = 127 Then
                    If objParamPropertyObject.Count = 1 Then
                        ' Same hex formatting as the octet-string branch above but with no GUID
                        ' special case, so every value of this oMSyntax stays raw hex.
                        strPropertyValue = BitConverter.ToString(CType(objParamPropertyObject.Value, Byte())).Replace("-", "")
                    ElseIf objParamPropertyObject.Count > 1 Then
                        strPropertyValue = ""
                        For intValueIndex = 1 To objParamPropertyObject.Count
                            strPropertyValue = strPropertyValue & BitConverter.ToString(CType(objParamPropertyObject.Value(intValueIndex - 1), Byte())).Replace("-", "") & ";"
                        Next
                    End If

                ElseIf strParamPropertyDataType(2) = "2.5.5.8" Or strParamPropertyDataType(2) = "" And strParamPropertyDataType(4) = "System.Boolean" Then
                    strPropertyValue = objParamPropertyObject.Value.ToString

                ElseIf strParamPropertyDataType(2) = "2.5.5.13" Then
                    strPropertyValue = "---> EM FALTA !"

                ElseIf strParamPropertyDataType(2) = "2.5.5.14" Then
                    strPropertyValue = "---> EM FALTA !"

                ElseIf strParamPropertyDataType(2) = "2.5.5.16" Then
                    ' Large integers are first reduced to a Long by ConvertADPropertyToLong. They
                    ' are then formatted by attribute name, and since both the name and the Case
                    ' labels are upper-cased, the match ignores case.
                    lngPropertyValue = ConvertADPropertyToLong(objParamPropertyObject.Value, strParamPropertyName.ToUpper)

                    Select Case strParamPropertyName.ToUpper
                        Case "forceLogoff".ToUpper
                            ' The lowest Long is stored as "Disabled" and 0 as "Enabled". Any
                            ' other value is stored as the text "Unknown Value", not as its
                            ' number.
                            Dim lngForceLogoffDisabled As Long = Long.MinValue
                            If lngPropertyValue = lngForceLogoffDisabled Then
                                strPropertyValue = "Disabled"
                            ElseIf lngPropertyValue = 0 Then
                                strPropertyValue = "Enabled"
                            Else
                                strPropertyValue = "Unknown Value"
                            End If

                        Case "accountExpires".ToUpper
                            Try
                                ' Both 0 and any value whose digits start with those of
                                ' Long.MaxValue (9223372036854775807) are stored as "0", so those
                                ' cases become indistinguishable. Other values are file times
                                ' shown in format "u". A value FromFileTime rejects, such as a
                                ' negative one, falls to the Catch and is stored as its digits.
                                If lngPropertyValue = 0 Or lngPropertyValue.ToString.StartsWith("922337203") Then
                                    strPropertyValue = "0"
                                Else
                                    strPropertyValue = DateTime.FromFileTime(lngPropertyValue).ToString("u")
                                End If
                            Catch exc As Exception
                                strPropertyValue = lngPropertyValue.ToString
                            End Try

                        Case "pwdLastSet".ToUpper
                            ' A pwdLastSet of 0 is stored as "0". Any other value becomes a local
                            ' file time in format "u". There is no Try here, so a value
                            ' FromFileTime rejects goes to the method's outer Catch.
                            If lngPropertyValue = 0 Then
                                strPropertyValue = "0"
                            Else
                                Dim dtmPwdLastSet As DateTime = DateTime.FromFileTime(lngPropertyValue)
                                If dtmPwdLastSet.IsDaylightSavingTime Then
                                    dtmPwdLastSet = dtmPwdLastSet.ToLocalTime
                                End If
                                strPropertyValue = dtmPwdLastSet.ToString("u")
                            End If

                        Case "badPasswordTime".ToUpper, "creationTime".ToUpper, "lastLogoff".ToUpper, "lastLogon".ToUpper, "lastLogonTimestamp".ToUpper, "lockoutTime".ToUpper
                            Try
                                Dim dtmLogonTime As DateTime = DateTime.FromFileTime(lngPropertyValue)
                                ' FromFileTime(0) lands in year 1601, so unset times fail the 1700
                                ' test and are stored as "0". Values that FromFileTime rejects are
                                ' stored as raw digits by the Catch.
                                If Year(dtmLogonTime) < 1700 Then
                                    strPropertyValue = "0"
                                Else
                                    If dtmLogonTime.IsDaylightSavingTime Then
                                        dtmLogonTime = dtmLogonTime.ToLocalTime
                                    End If
                                    strPropertyValue = dtmLogonTime.ToString("u")
                                End If
                            Catch exc As Exception
                                strPropertyValue = lngPropertyValue.ToString
                            End Try

                        Case Else
                            Try
                                ' DateTime.MinValue.Ticks is 0, so negative large integers skip
                                ' the date attempt and are stored as digits;
                                ' ReadADObjectAtributtes relies on this when it parses maxPwdAge.
                                ' Positive values become dates unless their year is below 1700.
                                ' For example, 36288000000000 is 42 days after 1601, so it stays
                                ' "36288000000000".
                                If lngPropertyValue >= DateTime.MinValue.Ticks And lngPropertyValue <= DateTime.MaxValue.Ticks Then
                                    Try
                                        Dim dtmValue As DateTime = DateTime.FromFileTime(lngPropertyValue)
                                        If Year(dtmValue) < 1700 Then
                                            strPropertyValue = lngPropertyValue.ToString
                                        Else
                                            If dtmValue.IsDaylightSavingTime Then
                                                dtmValue = dtmValue.ToLocalTime
                                            End If
                                            strPropertyValue = dtmValue.ToString("u")
                                        End If
                                    Catch exc As Exception
                                        strPropertyValue = lngPropertyValue.ToString
                                    End Try
                                Else
                                    strPropertyValue = lngPropertyValue.ToString
                                End If
                            Catch exc As Exception
                                strPropertyValue = lngPropertyValue.ToString
                            End Try
                    End Select

                ElseIf strParamPropertyDataType(2) = "2.5.5.15" Then
                    ' The whole collection, not just Value, is handed to
                    ' GetAdObjetcSecurityDescription, which produces the stored text.
                    strPropertyValue = GetAdObjetcSecurityDescription(objParamPropertyObject)
                End If
            End If

            ' When the sentinel is still set, the stored value becomes the syntax entries in the
            ' order 2, 3, 4, 0, 1, separated by " - ". Entry 1 is changed to "string" only after
            ' that text is built, so the text still shows the original common name. The changed
            ' entry is then stored with the row by the caller.
            If strPropertyValue = "NULL" Then
                strPropertyValue = strParamPropertyDataType(2) & " - " & strParamPropertyDataType(3) & " - " & strParamPropertyDataType(4) & " - " & strParamPropertyDataType(0) & " - " & strParamPropertyDataType(1)
                strParamPropertyDataType(1) = "string"
            End If
        Catch exc As Exception
            ' The same diagnostic, prefixed with "Error --> ", is stored. The log entry carries
            ' lngPropertyValue, which is still 0 unless the large-integer branch had already
            ' converted the value.
            strPropertyValue = "Error --> " & strParamPropertyDataType(2) & " - " & strParamPropertyDataType(3) & " - " & strParamPropertyDataType(4) & " - " & strParamPropertyDataType(0) & " - " & strParamPropertyDataType(1)
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Property Name --> " & strParamPropertyName & " | Property Value --> " & lngPropertyValue.ToString, exc)
            strParamPropertyDataType(1) = "string"
        End Try

        Return strPropertyValue
    End Function

    ''' <summary>
    ''' Stores every property of one directory object plus derived rows: a Path row first, a
    ''' bit-by-bit split of userAccountControl, lockout duration in seconds, a computed lock state,
    ''' the user-can-change-password state and, after the loop, a password expiration date. Policy
    ''' values read from domainDNS objects are kept in module-level variables and used by later user
    ''' objects.
    ''' </summary>
    Public Sub ReadADObjectAtributtes(ByVal paramADObject As DirectoryEntry, ByVal lngIDDomainController As Long)
        Dim strObjProperty As String
        Dim strObjPropertyType As String = ""
        Dim lstObjPropertySyntax As New List(Of String)
        Dim lstUACPropertySyntax As New List(Of String)
        Dim strPropertyValue As String = ""
        Dim lngIDPropertyName As Long = 0
        Dim lngIDPropertyValue As Long = 0
        Dim lngIDObject As Long = 0
        Dim strUACBinaryValue As String = ""
        Dim strObjSchemaClassName As String = ""
        Dim strObjGuid As String = ""
        Dim objPwdLastSet As Object = Nothing
        Dim blnDontExpirePasswordFlag As Boolean = False
        Dim lngLockoutDurationInSeconds As Long = 0
        Dim strAccountLocKed = "False"
        Dim strUserCanChangePassword = "True"
        Dim blnCalculatePasswordExpirationDateFlag As Boolean = False
        Dim strObjectPath As String = ""
        Dim blnInsertAttributeNameHashAvailableTmp As Boolean = True

        Try
            ' The schema class decides the user-only steps (expiration flag and change-password
            ' row) and the domainDNS-only updates of the module-level policy values. All these
            ' comparisons are case-sensitive.
            strObjSchemaClassName = GetADObjectSchemaClassName(paramADObject)
            strObjGuid = GetADObjectGuid(paramADObject)
            ' The object's ID is looked up by its upper-case GUID string; no object row is created
            ' here. Every row inserted below is attached to this ID.
            lngIDObject = SelectRecords.GetIDAdObject(strObjGuid)

            ' ***************************************************************
            ' Set the Object Path Attribute/Value
            ' ***************************************************************
            strObjProperty = "Path"

            strPropertyValue = GetADObjectPath(paramADObject)
            ' The path is kept for GetObjectAttibuteSyntax, which uses it to recognise RootDSE
            ' entries and give their properties a text syntax.
            strObjectPath = strPropertyValue
            strObjPropertyType = strPropertyValue.GetType.ToString

            ' The Path pseudo-attribute gets a hand-built 13-entry list, the same length as the
            ' lists GetObjectAttibuteSyntax returns. Entry 4 holds the .NET type of the path
            ' string, which is "System.String".
            lstObjPropertySyntax.Add(strObjProperty)      'Property/Attribute Name
            lstObjPropertySyntax.Add("")                  'Common Name
            lstObjPropertySyntax.Add("")                  'attributeSyntax = "2.5.5.2" - Property Type - This defines the lenght of the Property/Attriute  http://msdn.microsoft.com/en-us/library/ms680924(v=vs.85).aspx
            lstObjPropertySyntax.Add(0)                      'oMSyntax = 19 - https://msdn.microsoft.com/en-us/library/windows/desktop/aa705850(v=vs.85).aspx
            lstObjPropertySyntax.Add(strObjPropertyType)  'Property Data Type - Property Value Type
            lstObjPropertySyntax.Add(1)
            lstObjPropertySyntax.Add("")                  'Single Value or Multi Value
            lstObjPropertySyntax.Add("")                  'adminDisplayName
            lstObjPropertySyntax.Add("")                  'adminDescription
            lstObjPropertySyntax.Add("")                  'systemFlags is in Attribute Description SystemOnly=0 or Operational Attribute
            lstObjPropertySyntax.Add("")                  'schemaFlagsEx
            lstObjPropertySyntax.Add("")                  'rangeUpper
            lstObjPropertySyntax.Add("")                  'rangeLower

            ' Every stored pair follows the same steps: insert the name, read its ID, insert the
            ' value, read its ID, then link the object ID, both IDs and the syntax list. Each
            ' lookup follows its insert and uses the same text, so keep that order when changing
            ' the pattern.
            Call InsertRecords.InsertAttibute(strObjProperty)
            lngIDPropertyName = SelectRecords.GetIDName(strObjProperty)
            Call InsertRecords.InsertValue(strPropertyValue)
            lngIDPropertyValue = SelectRecords.GetIDValue(strPropertyValue)
            Call InsertRecords.InsertADObjectsAttributes(lngIDObject, lngIDPropertyName, lngIDPropertyValue, lstObjPropertySyntax)

            ' ***************************************************************
            ' Read the AD Objects Attributes/Values
            ' ***************************************************************
            For Each objValColPropertyValueCollection As PropertyValueCollection In paramADObject.Properties
                ' *******************************************************************************************************************************
                ' Set the Property Name
                ' *******************************************************************************************************************************
                strObjProperty = GetPropertyName(objValColPropertyValueCollection)

                ' *******************************************************************************************************************************
                ' Set the .Net Property .NET Type
                ' *******************************************************************************************************************************
                strObjPropertyType = GetPropertyValueType(objValColPropertyValueCollection)

                ' *******************************************************************************************************************************
                ' Set the Property Syntax Attributes
                ' *******************************************************************************************************************************
                ' Get the Property Syntax Attributes in a List
                lstObjPropertySyntax = GetObjectAttibuteSyntax(strObjProperty, strObjPropertyType, strObjectPath)

                ' *******************************************************************************************************************************
                ' Get the Property Value - strPropertyvalue
                ' *******************************************************************************************************************************
                blnInsertAttributeNameHashAvailableTmp = True
                ' Entry 9 is "1" when bit 0x1 of the schema's systemFlags is clear, as set in
                ' GetObjectAttibuteSyntax. Only attributes with that entry go through the
                ' duplicate check. Any other entry-9 value, including the "0" of attributes
                ' missing from the schema, is always inserted.
                If lstObjPropertySyntax(9) = "1" Then
                    ' Check if is the lastLogonTimestamp attribute that can exist in all domain controllers in a domain with different values
                    If strObjProperty.Trim.ToUpper = "LASTLOGONTIMESTAMP" Then
                        blnInsertAttributeNameHashAvailableTmp = True
                    Else
                        ' lstHashSetAttributeNames is a module-level set keyed by GUID plus
                        ' attribute name, and Add returns False for a key already present. A later
                        ' read of the same object in the run therefore skips attributes it has
                        ' already stored.
                        If lstHashSetAttributeNames.Add(strObjGuid & strObjProperty) Then
                            blnInsertAttributeNameHashAvailableTmp = True
                        Else
                            blnInsertAttributeNameHashAvailableTmp = False
                            ' The expiration flag ends up reflecting the last attribute handled.
                            ' An insert on a user object sets it, and a skipped duplicate clears
                            ' it.
                            blnCalculatePasswordExpirationDateFlag = False
                        End If
                    End If
                Else
                    blnInsertAttributeNameHashAvailableTmp = True
                End If

                If blnInsertAttributeNameHashAvailableTmp = True Then
                    ' Only user objects raise the flag, so objects of any other class never get an
                    ' expiration row.
                    If strObjSchemaClassName = "user" Then
                        blnCalculatePasswordExpirationDateFlag = True
                    End If

                    ' The collection is fetched again by name and passed late-bound.
                    ' GetValPropVIII may rewrite entry 1 of lstObjPropertySyntax before the insert
                    ' below stores that list.
                    strPropertyValue = GetValPropVIII(paramADObject.Properties(strObjProperty), strObjProperty, lstObjPropertySyntax)

                    Call InsertRecords.InsertAttibute(strObjProperty)
                    lngIDPropertyName = SelectRecords.GetIDName(strObjProperty)
                    Call InsertRecords.InsertValue(strPropertyValue)
                    lngIDPropertyValue = SelectRecords.GetIDValue(strPropertyValue)
                    Call InsertRecords.InsertADObjectsAttributes(lngIDObject, lngIDPropertyName, lngIDPropertyValue, lstObjPropertySyntax)

                    ' *******************************************************************************************************************************
                    ' Manage the User Account Control Attributes
                    ' *******************************************************************************************************************************
                    If strObjProperty = "userAccountControl" Then
                        If Len(strPropertyValue) > 0 And strPropertyValue <> "NULL" Then
                            ' The decimal value becomes 32 binary digits, most significant first,
                            ' so bit k sits at index 31 - k and Substring(31,1) is bit 0. For
                            ' example, 66048 (65536 + 512) puts "1" at index 22 and index 15 and
                            ' "0" elsewhere. An empty result stores 32 zeros. A text that is not a
                            ' decimal Int32 throws, and the outer Catch ends this object.
                            strUACBinaryValue = Convert.ToString(Convert.ToInt32(strPropertyValue), 2).PadLeft(32, "0"c)
                        Else
                            strUACBinaryValue = "00000000000000000000000000000000"
                        End If

                        ' This 5-entry list is filled only here. Its non-zero Count later tells
                        ' the expiration step that userAccountControl was stored for this object.
                        ' The same list serves every UAC row and the expiration row, with only
                        ' entry 0 changed each time.
                        lstUACPropertySyntax.Add("")         'Property/Attribute Name
                        lstUACPropertySyntax.Add("")         'Common Name
                        lstUACPropertySyntax.Add("")         'attributeSyntax = "2.5.5.2" - Property Type - This defines the lenght of the Property/Attriute - http://msdn.microsoft.com/en-us/library/ms680924(v=vs.85).aspx
                        lstUACPropertySyntax.Add("")         'oMSyntax = 19 - https://msdn.microsoft.com/en-us/library/windows/desktop/aa705850(v=vs.85).aspx
                        lstUACPropertySyntax.Add("String")   'Property Data Type - Property Value Type

                        ' The full 32-digit string is stored first, followed by 32 single-digit
                        ' rows, one per bit.
                        lstUACPropertySyntax(0) = "UAC_BinaryValue"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue)
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue), lstUACPropertySyntax)

                        ' The rows run from bit 0 (index 31) up to bit 31 (index 0). The two-digit
                        ' number in each row name is the bit position plus one.
                        lstUACPropertySyntax(0) = "UAC_01_RESERVED01"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(31, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(31, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_02_ACCOUNTDISABLE"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(30, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(30, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_03_RESERVED03"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(29, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(29, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_04_HOMEDIR_REQUIRED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(28, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(28, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_05_LOCKOUT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(27, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(27, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_06_PASSWD_NOTREQD"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(26, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(26, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_07_PASSWD_CANT_CHANGE"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(25, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(25, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_08_ENCRYPTED_TEXT_PWD_ALLOWED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(24, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(24, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_09_RESERVED09"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(23, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(23, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_10_NORMAL_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(22, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(22, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_11_RESERVED11"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(21, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(21, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_12_INTERDOMAIN_TRUST_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(20, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(20, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_13_WORKSTATION_TRUST_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(19, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(19, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_14_SERVER_TRUST_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(18, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(18, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_15_RESERVED15"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(17, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(17, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_16_RESERVED16"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(16, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(16, 1)), lstUACPropertySyntax)

                        ' Index 15 is bit 16, value 65536. Its digit also drives
                        ' blnDontExpirePasswordFlag below.
                        lstUACPropertySyntax(0) = "UAC_17_DONT_EXPIRE_PASSWORD"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(15, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(15, 1)), lstUACPropertySyntax)
                        ' Dont Expire Password Flag
                        If strUACBinaryValue.Substring(15, 1) = 1 Then
                            blnDontExpirePasswordFlag = True
                        Else
                            blnDontExpirePasswordFlag = False
                        End If

                        lstUACPropertySyntax(0) = "UAC_18_MNS_LOGON_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(14, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(14, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_19_SMARTCARD_REQUIRED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(13, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(13, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_20_TRUSTED_FOR_DELEGATION"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(12, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(12, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_21_NOT_DELEGATED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(11, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(11, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_22_USE_DES_KEY_ONLY"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(10, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(10, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_23_DONT_REQ_PREAUTH"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(9, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(9, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_24_PASSWORD_EXPIRED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(8, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(8, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_25_TRUSTED_TO_AUTH_FOR_DELEGATION"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(7, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(7, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_26_NO_AUTH_DATA_REQUIRED"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(6, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(6, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_27_PARTIAL_SECRETS_ACCOUNT"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(5, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(5, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_28_RESERVED28"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(4, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(4, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_29_RESERVED29"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(3, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(3, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_30_RESERVED30"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(2, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(2, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_31_RESERVED31"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(1, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(1, 1)), lstUACPropertySyntax)

                        lstUACPropertySyntax(0) = "UAC_32_RESERVED32"
                        Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUACBinaryValue.Substring(0, 1))
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strUACBinaryValue.Substring(0, 1)), lstUACPropertySyntax)
                    End If

                    ' ********************************************************************************************************************************
                    ' Manage Password Polices in Sepaterd Variables for the Calculations later
                    ' ********************************************************************************************************************************
                    If strObjProperty = "maxPwdAge" And strObjSchemaClassName = "domainDNS" Then
                        ' maxPwdAge holds a negative count of 100-nanosecond intervals, and
                        ' GetValPropVIII leaves negative large integers as plain digits, so
                        ' negating the string gives a positive tick count. Example:
                        ' "-36288000000000" becomes 36288000000000, which is 42 days at
                        ' 864000000000 ticks per day. lngMaxPwdAge is module-level, so users read
                        ' before any domainDNS object use whatever value it held before. Passwords
                        ' that never expire hold the lowest Long, which has no positive and gives 0.
                        lngMaxPwdAge = If(CLng(strPropertyValue) = Long.MinValue, 0, CLng(strPropertyValue * -1))
                    End If

                    ' pwdLastSet is a Unit64Long Data Type that cannot be converted to a .Net Value - This is need to calculate the Password Expiration Date
                    If strObjProperty = "pwdLastSet" Then
                        ' The raw value is kept rather than the formatted text. After the loop it
                        ' is passed, together with lngMaxPwdAge, to
                        ' ConvertValueToUniversalDateTime.
                        If Not IsNothing(paramADObject.Properties(strObjProperty).Value) Then
                            objPwdLastSet = paramADObject.Properties(strObjProperty).Value
                        Else
                            objPwdLastSet = Nothing
                        End If
                    End If

                    ' Manage Account Lockout Policy - Setup the Account Lockout Duration in Seconds
                    If strObjProperty = "lockoutDuration" Then
                        ' Any object carrying lockoutDuration gets the derived seconds row. Only a
                        ' domainDNS object also updates the module-level duration that later
                        ' lockoutTime checks use.
                        lngLockoutDurationInSeconds = GetTimeFromNano(ConvertADPropertyToLong(paramADObject.Properties(strObjProperty).Value, ""), "Seconds")
                        ' The domain's duration decides whether the accounts read after it are locked.
                        If strObjSchemaClassName = "domainDNS" Then lngDomainLockoutDurationInSeconds = lngLockoutDurationInSeconds

                        ' The schema list of lockoutDuration is reused for the derived row, with
                        ' all 13 entries overwritten. The list therefore needs at least 13
                        ' entries, or the assignment throws into the outer Catch.
                        lstObjPropertySyntax(0) = "lockoutDuration_Seconds"
                        lstObjPropertySyntax(1) = ""
                        lstObjPropertySyntax(2) = ""
                        lstObjPropertySyntax(3) = ""
                        lstObjPropertySyntax(4) = "Long"
                        lstObjPropertySyntax(5) = ""
                        lstObjPropertySyntax(6) = ""
                        lstObjPropertySyntax(7) = ""
                        lstObjPropertySyntax(8) = ""
                        lstObjPropertySyntax(9) = "1"
                        lstObjPropertySyntax(10) = ""
                        lstObjPropertySyntax(11) = ""
                        lstObjPropertySyntax(12) = ""
                        Call InsertRecords.InsertAttibute(lstObjPropertySyntax(0))
                        Call InsertRecords.InsertValue(lngLockoutDurationInSeconds.ToString)
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstObjPropertySyntax(0)), SelectRecords.GetIDValue(lngLockoutDurationInSeconds.ToString), lstObjPropertySyntax)
                    End If

                    ' Check if Account is Locked Right Now
                    If strObjProperty = "lockoutTime" Then
                        ' A duration of 0, including when no domain has set one yet, always
                        ' reports "False". Otherwise GetLockOutAccountStatus checks whether the
                        ' lockout happened within the last duration seconds.
                        If lngDomainLockoutDurationInSeconds > 0 Then
                            If GetLockOutAccountStatus(paramADObject.Properties(strObjProperty).Value, lngDomainLockoutDurationInSeconds) = True Then
                                strAccountLocKed = "True"
                            Else
                                strAccountLocKed = "False"
                            End If
                        Else
                            strAccountLocKed = "False"
                        End If

                        ' Same reuse of the 13-entry list as for lockoutDuration_Seconds, with
                        ' entry 4 marking the value as Boolean.
                        lstObjPropertySyntax(0) = "AccountLocked"
                        lstObjPropertySyntax(1) = ""
                        lstObjPropertySyntax(2) = ""
                        lstObjPropertySyntax(3) = ""
                        lstObjPropertySyntax(4) = "Boolean"
                        lstObjPropertySyntax(5) = ""
                        lstObjPropertySyntax(6) = ""
                        lstObjPropertySyntax(7) = ""
                        lstObjPropertySyntax(8) = ""
                        lstObjPropertySyntax(9) = "1"
                        lstObjPropertySyntax(10) = ""
                        lstObjPropertySyntax(11) = ""
                        lstObjPropertySyntax(12) = ""
                        Call InsertRecords.InsertAttibute(lstObjPropertySyntax(0))
                        Call InsertRecords.InsertValue(strAccountLocKed)
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstObjPropertySyntax(0)), SelectRecords.GetIDValue(strAccountLocKed), lstObjPropertySyntax)
                    End If

                    ' SecurityDescription Manipulation
                    If strObjProperty = "nTSecurityDescriptor" And strObjSchemaClassName = "user" Then
                        ' Only user objects get this row, and only when their nTSecurityDescriptor
                        ' passed the duplicate check above. The answer comes from
                        ' GetUserCanChangePasswordStatus, which is given the whole entry.
                        strUserCanChangePassword = GetUserCanChangePasswordStatus(paramADObject)

                        lstObjPropertySyntax(0) = "UserCanChangePassword"
                        lstObjPropertySyntax(1) = ""
                        lstObjPropertySyntax(2) = ""
                        lstObjPropertySyntax(3) = ""
                        lstObjPropertySyntax(4) = "Boolean"
                        lstObjPropertySyntax(5) = ""
                        lstObjPropertySyntax(6) = ""
                        lstObjPropertySyntax(7) = ""
                        lstObjPropertySyntax(8) = ""
                        lstObjPropertySyntax(9) = "1"
                        lstObjPropertySyntax(10) = ""
                        lstObjPropertySyntax(11) = ""
                        lstObjPropertySyntax(12) = ""
                        Call InsertRecords.InsertAttibute(lstObjPropertySyntax(0))
                        Call InsertRecords.InsertValue(strUserCanChangePassword)
                        Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstObjPropertySyntax(0)), SelectRecords.GetIDValue(strUserCanChangePassword), lstObjPropertySyntax)
                    End If
                End If
            Next

            ' Calculate the Password Expiration Date
            If blnCalculatePasswordExpirationDateFlag = True And lstUACPropertySyntax.Count > 0 Then
                ' Runs only when the flag is set and userAccountControl was stored for this
                ' object. A date is computed only when pwdLastSet was read, lngMaxPwdAge is
                ' positive (set by an earlier domainDNS object) and the don't-expire bit is clear;
                ' otherwise "0" is stored.
                Dim strPasswordExpirationDate As String

                If Not IsNothing(objPwdLastSet) And lngMaxPwdAge > 0 And blnDontExpirePasswordFlag = False Then
                    strPasswordExpirationDate = ConvertValueToUniversalDateTime(objPwdLastSet, lngMaxPwdAge)
                Else
                    strPasswordExpirationDate = "0"
                End If

                ' The UAC list is reused with entry 0 renamed, so the expiration row carries the
                ' same five entries as the UAC rows.
                lstUACPropertySyntax(0) = "passwordExpirationDate"
                Call InsertRecords.InsertAttibute(lstUACPropertySyntax(0))
                Call InsertRecords.InsertValue(strPasswordExpirationDate)
                Call InsertRecords.InsertADObjectsAttributes(lngIDObject, SelectRecords.GetIDName(lstUACPropertySyntax(0)), SelectRecords.GetIDValue(strPasswordExpirationDate), lstUACPropertySyntax)
            End If
        Catch exc As Exception
            ' An exception at any step skips the object's remaining properties and derived rows.
            ' Rows already inserted stay in place.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", exc)
        End Try
    End Sub

    Public Function GetPropertyName(ByVal collParamPropValue As PropertyValueCollection) As String
        Dim strPropName As String = ""

        Try
            ' PropertyName is the attribute's LDAP display name. Its spelling is used for the
            ' schema lookup and for every name-based check in ReadADObjectAtributtes.
            strPropName = collParamPropValue.PropertyName
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
            strPropName = "No Access!"
        End Try

        Return strPropName
    End Function

    Public Function GetPropertyValueType(ByVal collParamPropValue As PropertyValueCollection) As String
        Dim strPropNetType As String = ""

        Try
            ' A multi-valued property gives "System.Object[]", which GetValPropVIII treats as text
            ' when no schema syntax is known. A null Value throws, is logged, and becomes "No
            ' Access!".
            strPropNetType = collParamPropValue.Value.GetType.ToString
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
            strPropNetType = "No Access!"
        End Try

        Return strPropNetType
    End Function

    ''' <summary>
    ''' Returns a 13-entry list: name, common name, attributeSyntax, oMSyntax, .NET type,
    ''' attributeID, single-valued flag, adminDisplayName, description, systemFlags test,
    ''' schemaFlagsEx test, rangeUpper and rangeLower. A non-empty list from
    ''' GetAttributeDescriptionFields is returned as it is, and the .NET type passed in is then
    ''' ignored. Only an empty list triggers the schema search. If an exception occurs, it is logged
    ''' and the list built so far is returned.
    ''' </summary>
    Public Function GetObjectAttibuteSyntax(ByVal strParamObjAttributeName As String, ByVal strParamPropertyType As String, ByVal strObjectPath As String) As List(Of String)
        Dim objADObjectSearcher As DirectorySearcher
        Dim objADAttributeDescriptionSearchResult As SearchResult
        Dim lstObjAttSyntax As New List(Of String)
        Dim lstADSchemaAttribute As New List(Of String)
        Dim strAttributeValue As String = ""
        Dim strTmp As String = ""
        Dim objResultPropertyValueCollection As ResultPropertyValueCollection

        Try
            lstADSchemaAttribute = SelectRecords.GetAttributeDescriptionFields(strParamObjAttributeName)
            If lstADSchemaAttribute.Count < 1 Then
                objADObjectSearcher = New DirectorySearcher(RootSchema)
                ' The search matches the schema entry whose lDAPDisplayName equals the property
                ' name, starting from module-level RootSchema. FindOne returns Nothing when no
                ' entry matches.
                objADObjectSearcher.Filter = "(lDAPDisplayName=" & strParamObjAttributeName & ")"
                objADObjectSearcher.SearchScope = SearchScope.Subtree

                objADAttributeDescriptionSearchResult = Nothing
                objADAttributeDescriptionSearchResult = objADObjectSearcher.FindOne
                If Not IsNothing(objADAttributeDescriptionSearchResult) Then
                    lstADSchemaAttribute.Add(strParamObjAttributeName)                                                        'Property/Attribute Name
                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("cn")
                    If objResultPropertyValueCollection.Count > 0 Then
                        lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))                                    'Common Name
                    Else
                        lstADSchemaAttribute.Add(strParamObjAttributeName)                                                    'Common Name
                    End If

                    ' If Object Path is RootDSE Assign the Syntax 2.5.5.4 - Unicode String to Property/Attribute
                    If strObjectPath.IndexOf("RootDSE") > 0 Then
                        lstADSchemaAttribute.Add("2.5.5.4")
                    Else
                        objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("attributeSyntax")
                        If objResultPropertyValueCollection.Count > 0 Then
                            lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))                                'Property/Attribute Syntax
                        Else
                            lstADSchemaAttribute.Add("")                                                                      ' Different Property/Attribute Type from Syntax
                        End If
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("oMSyntax")
                    If objResultPropertyValueCollection.Count > 0 Then
                        lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))                                    'Property/Attribute oMSyntax
                    Else
                        lstADSchemaAttribute.Add("")                                                                          ' Different Property/Attribute Type from Syntax
                    End If

                    lstADSchemaAttribute.Add(strParamPropertyType)                                                            'Property/Attribute Type .Net

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("attributeID")
                    If objResultPropertyValueCollection.Count > 0 Then
                        lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))                                    'attributeID
                    Else
                        lstADSchemaAttribute.Add("")                                                                          ' Missing attributeID
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("isSingleValued")
                    If objResultPropertyValueCollection.Count > 0 Then
                        ' VB compares the Boolean from the search result with TriState.True (-1)
                        ' numerically, and True converts to -1. Single-valued attributes therefore
                        ' get "1" and multi-valued ones get "0".
                        If objResultPropertyValueCollection.Item(0) = TriState.True Then
                            lstADSchemaAttribute.Add("1")                                                                     'isSingleValued=1 = MultiValued=0 - isSingleValued=0 = MultiValued=1 - Is Single or Multi Value Attribute
                        Else
                            lstADSchemaAttribute.Add("0")                                                                     'isSingleValued=1 = MultiValued=0 - isSingleValued=0 = MultiValued=1 - Is Single or Multi Value Attribute
                        End If
                    Else
                        lstADSchemaAttribute.Add("")                                                                          ' Missing isSingleValued - Multi or Single Value Attribute
                    End If

                    ' Property/Attribute Name Text - adminDisplayName
                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("adminDisplayName")
                    If objResultPropertyValueCollection.Count > 0 Then
                        strTmp = objResultPropertyValueCollection.Item(0)
                    Else
                        strTmp = ""                                                                                           ' Missing adminDisplayName
                    End If
                    lstADSchemaAttribute.Add(strTmp)

                    ' Property/Attribute description
                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("adminDescription")
                    Dim strAdminDescription As String
                    If objResultPropertyValueCollection.Count > 0 Then
                        strAdminDescription = objResultPropertyValueCollection.Item(0)
                    Else
                        strAdminDescription = ""  ' Missing adminDescription
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("description")
                    Dim strDescription As String
                    If objResultPropertyValueCollection.Count > 0 Then
                        strDescription = objResultPropertyValueCollection.Item(0)
                    Else
                        strDescription = ""     ' Missing description
                    End If

                    ' Entry 8 receives adminDescription only if a non-blank text results from
                    ' joining description with adminDescription, the latter counted only when it
                    ' differs from adminDisplayName. For example, adminDescription equal to the
                    ' display name with an empty description gives a blank join, so "" is stored.
                    If strAdminDescription.Trim.Length > 0 Or strDescription.Trim.Length > 0 Then

                        strAttributeValue = ""
                        If strAdminDescription <> strTmp Then
                            strAttributeValue = strAdminDescription
                        End If

                        strAttributeValue = strAttributeValue & " " & strDescription
                        strAttributeValue = strAttributeValue.Trim

                        If strAttributeValue.Length > 0 Then
                            ' Even when description supplied the non-blank text, the unchanged
                            ' adminDescription is what gets stored here, not the joined text.
                            lstADSchemaAttribute.Add(strAdminDescription)
                        Else
                            lstADSchemaAttribute.Add("")                             ' Missing adminDescription and descriptions
                        End If
                    Else
                        lstADSchemaAttribute.Add("")                                 ' Missing adminDescription and description
                    End If

                    ' systemFlags Analisys
                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("systemFlags")
                    If objResultPropertyValueCollection.Count > 0 Then
                        ' The bit test uses And on the raw value, and a non-zero result counts as
                        ' True. systemFlags 17 stores "0" and 16 stores "1".
                        ' ReadADObjectAtributtes looks for "1" in this entry before it
                        ' deduplicates.
                        If objResultPropertyValueCollection.Item(0) And &H1 Then
                            lstADSchemaAttribute.Add("0")                                ' 0 - SecurityAttributeAnalysis.Insecure
                        Else
                            lstADSchemaAttribute.Add("1")                                ' 1 - SecurityAttributeAnalysis.Secure
                        End If
                    Else
                        lstADSchemaAttribute.Add("")                                     ' Missing systemFlags
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("schemaFlagsEx")
                    If objResultPropertyValueCollection.Count > 0 Then
                        ' The same bit test on schemaFlagsEx: bit 0x1 set stores "1", clear stores
                        ' "0", and a missing value stores "".
                        If objResultPropertyValueCollection.Item(0) And &H1 Then
                            lstADSchemaAttribute.Add("1")                                ' Attribute is in the ANR set with ambiguous name resolution (ANR) - Searches faster
                        Else
                            lstADSchemaAttribute.Add("0")                                ' Attribute is not in the ANR set
                        End If
                    Else
                        lstADSchemaAttribute.Add("")                                     ' Missing schemaFlagsEx
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("rangeUpper")
                    If objResultPropertyValueCollection.Count > 0 Then
                        ' The numeric range value becomes text when it is added to the String
                        ' list. rangeLower below works the same way.
                        lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))  ' rangeUpper
                    Else
                        lstADSchemaAttribute.Add("")                                        ' Missing rangeUpper
                    End If

                    objResultPropertyValueCollection = objADAttributeDescriptionSearchResult.Properties("rangeLower")
                    If objResultPropertyValueCollection.Count > 0 Then
                        lstADSchemaAttribute.Add(objResultPropertyValueCollection.Item(0))  ' rangeLower
                    Else
                        lstADSchemaAttribute.Add("")                                        ' Missing rangeLower
                    End If

                    objResultPropertyValueCollection = Nothing
                Else
                    ' Without a schema entry, the list is filled to the same 13 entries with fixed
                    ' values. Entry 6 is "1", entry 9 is "0" so ReadADObjectAtributtes never
                    ' deduplicates it, and entry 10 is "1". Only this branch adds the list to
                    ' lstSchemaAttributes.
                    lstADSchemaAttribute.Add(strParamObjAttributeName)                          'Property/Attribute Name
                    lstADSchemaAttribute.Add(strParamObjAttributeName)                          'Common Name
                    ' If Object Path is RootDSE Assign the Syntax 2.5.5.4 - Unicode String to Property/Attribute
                    If strObjectPath.IndexOf("RootDSE") > 0 Then
                        lstADSchemaAttribute.Add("2.5.5.4")
                    Else
                        lstADSchemaAttribute.Add("")                                            ' Missing attributeSyntax
                    End If

                    lstADSchemaAttribute.Add("")                                                ' Property/Attribute oMSyntax
                    lstADSchemaAttribute.Add(strParamPropertyType)                              ' Property/Attribute Type .Net
                    lstADSchemaAttribute.Add("")                                                ' Missing attributeID
                    lstADSchemaAttribute.Add(1)                                                 'Single Value or Multi Value
                    lstADSchemaAttribute.Add("")                                                ' Missing Property/Attribute Name Text - adminDisplayName
                    lstADSchemaAttribute.Add("")                                                ' Missing Property/Attribute description
                    lstADSchemaAttribute.Add(0)                                                 ' systemFlags Analisys - Attribute Type - Secure/Insecure
                    lstADSchemaAttribute.Add(1)                                                 ' schemaFlagsEx
                    lstADSchemaAttribute.Add("")                                                ' rangeUpper
                    lstADSchemaAttribute.Add("")                                                ' rangeLower

                    lstSchemaAttributes.Add(lstADSchemaAttribute)
                End If

                ' Runs for both outcomes of the schema search, once for each attribute name that
                ' GetAttributeDescriptionFields did not already return.
                Call UpdateRecords.UpdateTADAttributeDesc(lstADSchemaAttribute)
                objADAttributeDescriptionSearchResult = Nothing
            End If
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return lstADSchemaAttribute
    End Function

#End Region

#Region "Functions to Maniputate AD structures"
    ''' <summary>
    ''' Works in whole seconds since #01/01/1601#. lockoutTime, in 100-nanosecond units, is divided
    ''' by 10,000,000. The threshold is the seconds from 1601 to Now minus the duration, shifted by
    ''' lngTimeZoneBias seconds. The account is locked if the lockout came after the threshold: with
    ''' a 1800-second duration, a lockout 600 seconds before Now returns True and one 2000 seconds
    ''' before returns False.
    ''' </summary>
    Function GetLockOutAccountStatus(ByVal objLockoutTime As Object, ByVal lngLockoutDurationInSeconds As Long) As Boolean
        Dim lngLockoutTime As Long = 0
        Dim dtmTmp As Date
        Dim lngDateAdd As Long = 0
        Dim blnAccountLockedStatus As Boolean = False

        ' The division yields a Double, which VB rounds when it is stored in the Long. A
        ' lockoutTime of 0 stays 0 and always returns False.
        lngLockoutTime = ConvertADPropertyToLong(objLockoutTime, "") / 10000000    ' in Seconds
        If lngLockoutTime <> 0 Then
            dtmTmp = DateAdd(DateInterval.Second, lngLockoutDurationInSeconds * -1, Now)
            dtmTmp = DateAdd(DateInterval.Second, lngTimeZoneBias, dtmTmp)

            lngDateAdd = DateDiff(DateInterval.Second, #01/01/1601#, dtmTmp, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)

            If lngLockoutTime > lngDateAdd Then
                blnAccountLockedStatus = True
            Else
                blnAccountLockedStatus = False
            End If
        Else
            blnAccountLockedStatus = False
        End If

        Return blnAccountLockedStatus
    End Function

    ''' <summary>
    ''' Reorders 32 hex digits into GUID layout. The first three groups are byte-reversed, and the
    ''' last two are copied as they are. For example, "0102030405060708090A0B0C0D0E0F10" becomes
    ''' "04030201-0605-0807-090A-0B0C0D0E0F10". Input shorter than 20 characters throws, the error
    ''' is logged, and the part built so far is returned.
    ''' </summary>
    Public Function GetGUIDFromString(ByVal strGUIDinHexFormat As String) As String
        Dim strGuidFormated As String = ""

        Try
            strGuidFormated = strGUIDinHexFormat.Substring(6, 2) '1re Byte in sAMAccount
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(4, 2) '2e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(2, 2) '3e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(0, 2) + "-" '4e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(10, 2) '5e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(8, 2) + "-" '6e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(14, 2) '7e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(12, 2) + "-" '8e
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(16, 4) + "-" '9e 10e 
            strGuidFormated = strGuidFormated + strGUIDinHexFormat.Substring(20) '11e -> (Format as HEX custom = 12, 12)

        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return strGuidFormated
    End Function

    Public Function GetGUIDOctetStringFromGUIDString(ByVal strObjectGuid As String) As String
        Dim gBytes As Byte()
        Dim strOctetString As String = ""

        Try
            ' The Guid constructor throws on text it cannot parse. The error is logged and an
            ' empty string is returned.
            Dim gTmp As New Guid(strObjectGuid)

            gBytes = gTmp.ToByteArray()

            ' Each byte of ToByteArray becomes a backslash and two lowercase hex digits, the
            ' escaped form LDAP filters use for binary values. For example,
            ' "04030201-0605-0807-090a-0b0c0d0e0f10" gives "\01\02\03...\10", the reverse of
            ' GetGUIDFromString.
            For Each gByte As Byte In gBytes
                strOctetString = strOctetString & "\" & gByte.ToString("x2")
            Next
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return strOctetString
    End Function

    Public Function GetGroupTypeDescription(ByVal lngGroupType As Long) As String
        Const ADS_GROUP_TYPE_GLOBAL_GROUP As Integer = &H2&
        Const ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP As Integer = &H4&
        Const ADS_GROUP_TYPE_LOCAL_GROUP As Integer = &H1&
        Const ADS_GROUP_TYPE_UNIVERSAL_GROUP As Integer = &H8&
        Const ADS_GROUP_TYPE_SECURITY_ENABLED As Integer = &H80000000

        Dim strGroupDescription As String = "Unknown"

        Try
            ' &H80000000 as an Integer is Integer.MinValue. Widened to Long for the And, it is
            ' negative, so any value with bit 31 set, whether negative or read unsigned, is
            ' reported as Security.
            If (lngGroupType And ADS_GROUP_TYPE_SECURITY_ENABLED) Then
                strGroupDescription = "Security - "
            Else
                strGroupDescription = "Distribution - "
            End If

            ' The scope bits are tested in this order and the first match wins. For example,
            ' -2147483643 (0x80000005) reports "Security - Local" even though bit 0x4 is also set,
            ' and -2147483646 (0x80000002) reports "Security - Global". A value with no scope bit
            ' set ends in "Unknown".
            If lngGroupType And ADS_GROUP_TYPE_LOCAL_GROUP Then
                strGroupDescription = strGroupDescription & "Local"
            ElseIf lngGroupType And ADS_GROUP_TYPE_DOMAIN_LOCAL_GROUP Then
                strGroupDescription = strGroupDescription & "Domain Local"
            ElseIf lngGroupType And ADS_GROUP_TYPE_GLOBAL_GROUP Then
                strGroupDescription = strGroupDescription & "Global"
            ElseIf lngGroupType And ADS_GROUP_TYPE_UNIVERSAL_GROUP Then
                strGroupDescription = strGroupDescription & "Universal"
            Else
                strGroupDescription = strGroupDescription & "Unknown"
            End If
        Catch exc As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", exc)
        End Try

        Return strGroupDescription
    End Function

    Function DecodeDnWithBinary(ByVal dnWithBinary As Object) As String
        ' Reads the COM value's properties by name through late-bound reflection and returns only
        ' its DNString. A value lacking these properties throws to the caller, where
        ' GetValPropVIII turns the exception into its error text.
        Dim dnWithBinaryType As Type = dnWithBinary.GetType()
        Dim binaryArray As Byte() = DirectCast(dnWithBinaryType.InvokeMember("BinaryValue",
            Reflection.BindingFlags.GetProperty, Nothing, dnWithBinary, Nothing), Byte())
        Dim dnString As String = DirectCast(dnWithBinaryType.InvokeMember("DNString",
            Reflection.BindingFlags.GetProperty, Nothing, dnWithBinary, Nothing), String)
        Return dnString
    End Function

#End Region

End Module
