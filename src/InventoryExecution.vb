Imports System.DirectoryServices

''' <summary>
''' Reads one Active Directory forest into the database: the inventory, the forest, its domains and
''' domain controllers, then every object of each domain naming context through each controller.
''' Runs on the inventory's worker thread; it touches no form.
''' </summary>
Public Module InventoryExecution

    ''' <summary>
    ''' Returns False when the forest cannot be reached with the given logon, or the run was
    ''' cancelled; nothing is kept then.
    ''' </summary>
    Public Function ExecuteInventory(ByVal boolLogOnToAForest As Boolean) As Boolean
        clPresentInventoryStats = New ClassInventoryStats
        clNumberOfADObjects = New ClassNumberOfADObjects
        lstDomainToInventory.Clear()
        lstDomainIDToInventory.Clear()
        lstOfDomainControllers.Clear()
        lstOfIDDomainController.Clear()
        lstTVObjects.Clear()
        lstClassNames.Clear()
        lstADObjGUID.Clear()
        lstHashSetAttributeNames.Clear()
        lngADOtherObjectsCount = 0
        lngADMsExchActiveSyncDeviceCount = 0
        lngADDnsNodeCount = 0
        lngADDnsZoneCount = 0
        lngADContactCount = 0
        lngADPrintQueueCount = 0
        lngADUserCount = 0
        lngADComputerCount = 0
        lngADGroupCount = 0
        lngADContainerCount = 0
        lngADOrganizationalUnitCount = 0
        lngDomainLockoutDurationInSeconds = 0
        lngMaxPwdAge = 0

        strExecutionStatus = "Connecting to the forest..."
        If boolLogOnToAForest Then
            objForestToinventory = GetForestToInventory_LoggONToAForest()
        Else
            objForestToinventory = GetForestToInventory_UserIsLoggedON()
        End If
        If objForestToinventory Is Nothing Then
            strExecutionStatus = "The forest could not be reached with this logon."
            Return False
        End If
        strForestName = GetForestName()
        strLoggedUser = GetLoggedUser()

        ActivateBDBeginTRansaction()
        InsertInventoryRecord(strForestName, strLoggedUser, strUserLDAPToInventory)
        lngIDInventory = GetIDInventory()
        InsertForestInformationRecord()
        lngIDForest = GetIDForest()
        clPresentInventoryStats.PresentNumberOfForests = 1
        GetDomainToInventoryFromForest()
        GetDomainControllersFromDomain()
        clPresentInventoryStats.TotalNumberOfDomainDCs = lstOfDomainControllers.Count

        For lngDCIterationNumber = 0 To lstOfDomainControllers.Count - 1
            If boolInventoryExecutionCanceled Then Exit For
            If Not TrialLimitAllows(clNumberOfADObjects.lngNumberOfDomainControllers) Then Exit For
            clNumberOfADObjects.lngNumberOfDomainControllers += 1
            clPresentInventoryStats.PresentNumberOfDomainDCs += 1
            lngIDDomainController = lstOfIDDomainController(lngDCIterationNumber)
            strDomainController = lstOfDomainControllers(lngDCIterationNumber)
            InventoryDomainController()
        Next

        If boolInventoryExecutionCanceled Then
            ExecuteBDRollBackTRansaction()
            strExecutionStatus = "The inventory was cancelled."
            Return False
        End If
        ExecuteBDCommitTRansactionAndCheckPoint()
        strExecutionStatus = "Inventory of " & strForestName & " finished."
        Return True
    End Function

    ''' <summary>
    ''' Binds to the root DSE, the domain and the schema through strDomainController with the run's
    ''' logon, stores the root DSE and then every object of the domain naming context, the domain
    ''' object first, since maxPwdAge and the lockout duration that the users need come from it.
    ''' </summary>
    Private Sub InventoryDomainController()
        Try
            strExecutionStatus = "Reading " & strDomainController & "..."
            RootDSE = New DirectoryEntry("LDAP://" & strDomainController & "/RootDSE", strUserLDAPToInventory, strPasswdUserLDAPToInventory, AuthenticationTypes.Secure)
            srtDefaultNamingContext = RootDSE.Properties("defaultNamingContext").Value.ToString
            strSchemaNamingContext = RootDSE.Properties("schemaNamingContext").Value.ToString
            RootAD = New DirectoryEntry("LDAP://" & strDomainController & "/" & srtDefaultNamingContext, strUserLDAPToInventory, strPasswdUserLDAPToInventory, AuthenticationTypes.Secure)
            RootSchema = New DirectoryEntry("LDAP://" & strDomainController & "/" & strSchemaNamingContext, strUserLDAPToInventory, strPasswdUserLDAPToInventory, AuthenticationTypes.Secure)

            InventoryADObject(RootDSE)
            InventoryADObject(RootAD)

            Dim objSearcher As New DirectorySearcher(RootAD) With {.Filter = "(objectClass=*)", .SearchScope = SearchScope.Subtree}
            ' Parents before their children, then by path: the same objects come first on every run.
            Dim lstResults As List(Of SearchResult) = objSearcher.FindAll().Cast(Of SearchResult).
                OrderBy(Function(r) r.Path.Split(","c).Length).ThenBy(Function(r) r.Path, StringComparer.OrdinalIgnoreCase).ToList()
            clPresentInventoryStats.TotalNumberOfDCObjects = lstResults.Count
            clPresentInventoryStats.PresentNumberOfDCObjects = 0
            Dim strDomainGuid As String = GetADObjectGuid(RootAD)
            For Each objResult As SearchResult In lstResults
                If boolInventoryExecutionCanceled Then Exit For
                clPresentInventoryStats.PresentNumberOfDCObjects += 1
                Dim objADObject As DirectoryEntry = objResult.GetDirectoryEntry()
                If GetADObjectGuid(objADObject) <> strDomainGuid Then InventoryADObject(objADObject)
            Next
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, PublicVariables.strProcedure, ex)
        End Try
    End Sub

    Private Sub InventoryADObject(ByVal objADObject As DirectoryEntry)
        Dim strObjectGuid As String = GetADObjectGuid(objADObject)
        ' An object already read through another controller is not counted again.
        If Not lstADObjGUID.Contains(strObjectGuid) AndAlso Not CountObjectKind(GetADObjectSchemaClassName(objADObject)) Then Exit Sub
        strExecutionStatus = strDomainController & ": " & GetADObjectName(objADObject)
        InsertRecords.InsertAdObjects(objADObject)
        ReadADObjectAtributtes(objADObject, lngIDDomainController)
        lstADObjGUID.Add(strObjectGuid)
    End Sub

    ''' <summary>
    ''' Counts one more object of the class's kind, unless the Trial limit of that kind is reached.
    ''' </summary>
    Private Function CountObjectKind(ByVal strSchemaClassName As String) As Boolean
        With clNumberOfADObjects
            Select Case strSchemaClassName
                Case "domainDNS"
                    If Not TrialLimitAllows(.lngNumberOfDomain) Then Return False
                    .lngNumberOfDomain += 1
                Case "user"
                    If Not TrialLimitAllows(.lngNumberOfUsers) Then Return False
                    .lngNumberOfUsers += 1
                Case "computer"
                    If Not TrialLimitAllows(.lngNumberOfComputers) Then Return False
                    .lngNumberOfComputers += 1
                Case "group"
                    If Not TrialLimitAllows(.lngNumberOfGroups) Then Return False
                    .lngNumberOfGroups += 1
                Case "organizationalUnit"
                    If Not TrialLimitAllows(.lngNumberOfOrganizationalUnits) Then Return False
                    .lngNumberOfOrganizationalUnits += 1
                Case "msExchActiveSyncDevice"
                    If Not TrialLimitAllows(.lngNumberOfExchangeDevices) Then Return False
                    .lngNumberOfExchangeDevices += 1
                Case Else
                    If Not TrialLimitAllows(.lngNumberOfOtherObjects) Then Return False
                    .lngNumberOfOtherObjects += 1
            End Select
        End With
        Return True
    End Function

    ''' <summary>
    ''' Only a valid Standard licence (mode 0) lifts the limit of intMaxTrialObjects per kind.
    ''' </summary>
    Private Function TrialLimitAllows(ByVal lngNumberOfObjects As Long) As Boolean
        Return intApplicationOperatingMode = 0 OrElse lngNumberOfObjects < intMaxTrialObjects
    End Function

End Module
