' Writes an Active Directory inventory into a SQLite database over the shared connection
' sqlDBConnection. It also seeds the application's default Admin user once the AppUsers table is
' found. Each insert routine builds an INSERT statement by string concatenation. Numeric keys are
' spliced in as literals, most read from module-level variables such as lngIDInventory,
' lngIDForest and lngIDDomainController, and text goes through named parameters added by
' AddTextParameter. Lookup tables (SchemaClass, AttributeName, AttributeValue) are queried through
' the GetID helpers before inserting, so a given name is stored once. Every routine catches its
' own exceptions and passes them to InsertErrorLog, which limits its own recursion with a shared
' counter.
Imports Microsoft.Data.Sqlite
Imports System.Reflection

Partial Module CreateTables


    ''' <summary>
    ''' Initializes table AppUsers from database.
    ''' Inserts default user in table if not exists.
    ''' </summary>
    Public Sub InicializeTAppUsers()
        'Auxiliar variables.
        Dim dmCommand As SqliteCommand
        Dim drReader As SqliteDataReader
        Dim blnTableCreated As Boolean

        ' Starts False so that a failure before the lookup finishes skips both the insert and the
        ' rollback in the catch block.
        blnTableCreated = False

        Try
            'Verifies if the users appuser table exists.
            dmCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='AppUsers';", sqlDBConnection)
            ' The query matches the table name exactly, so the reader returns at most one row, and
            ' only when AppUsers exists.
            drReader = dmCommand.ExecuteReader
            Do While drReader.Read
                ' Re-checks the returned name before setting the flag; when no row comes back, the
                ' flag stays False and no insert is attempted.
                If drReader.GetString(0) = "AppUsers" Then
                    blnTableCreated = True
                End If
            Loop
            ' The reader is closed before the same connection opens a transaction and runs the
            ' INSERT below.
            drReader.Close()

            'If users appuser table exists, insert the default user.
            If CInt(blnTableCreated) = CInt(True) Then
                'Open new database log register.
                ActivateBDBeginTRansaction()

                'Insert default user on table AppUsers
                'AppUserName [is not the LDAP user] it is the user defined on the application or for acces to the app.
                dmCommand = New SqliteCommand("INSERT INTO AppUsers (" +
                                    "AppUserName, AppUserPassword, AppUserFirstName, " +
                                    "AppUserlastName, AppUserEmail, AppUserIsAdmin, " +
                                    "AppUserEnabled, AppUserRegistrationDate) VALUES ('Admin', '', 'Administrator', '', '', 'true', 'true', '" & Date.Now.ToString("u") & "');", sqlDBConnection)
                ' Runs between the begin and commit helpers. CInt(True) is -1 on both sides of the
                ' comparison above, so this branch runs exactly when the flag is True. The
                ' statement itself does not check for an existing Admin row, so each call where
                ' the table exists sends another insert.
                dmCommand.ExecuteNonQuery()

                'Close database log register.
                ExecuteBDCommitTRansactionAndCheckPoint()
            End If

            ' Drops the local command reference; the reader was already closed above.
            dmCommand = Nothing
        Catch exException As Exception
            ' A rollback is attempted only once the table was found, because no transaction is
            ' opened before that point.
            If blnTableCreated Then ExecuteBDRollBackTRansaction()
            ' MethodBase.GetCurrentMethod().Name supplies this routine's own name for the log row,
            ' and the exception is not rethrown.
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub


End Module

''' <summary>
''' The routines here share module-level state: the current inventory, forest and domain controller
''' keys, the lists lstTVObjects, lstClassNames and lstADObjGUID, and several object counters.
''' </summary>
Module InsertRecords

    ''' <summary>
    ''' Inserts in table Inventory a new register, from database.
    ''' </summary>
    ''' <param name="strForestToInventory"></param>
    ''' <param name="strLoggedUser"></param>
    ''' <param name="strUserLDAPToInventory"></param>
    Public Sub InsertInventoryRecord(strForestToInventory As String, strLoggedUser As String, strUserLDAPToInventory As String)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Inserts Inventory table register on database acording to paramaters for the forest to inventory module is gathering.
            strCommand = "Insert Into Inventory ("
            ' The numbered values below must line up with these five columns in the same order.
            strCommand = strCommand & "[IDAppUser], [ExecDateTime], [Forest], [User], [UserCredentials]"
            strCommand = strCommand & ") Values ("
            ' The current application user's ID is concatenated as a numeric literal rather than
            ' passed as a parameter.
            strCommand = strCommand & clCurrentAppUser.IDAppUser.ToString & ","
            ' Format "u" gives a sortable date-time text, which is wrapped in single quotes to
            ' form an SQL string literal.
            strCommand = strCommand & "'" & Date.Now.ToString("u") & "',"
            strCommand = strCommand & "@Forest,"
            strCommand = strCommand & "@User,"
            strCommand = strCommand & "@UserCredentials"
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            ' The binary If replaces a Nothing argument with empty text, so each parameter
            ' receives a string.
            dmCommand.Parameters.AddWithValue("@Forest", If(strForestToInventory, ""))
            dmCommand.Parameters.AddWithValue("@User", If(strLoggedUser, ""))
            dmCommand.Parameters.AddWithValue("@UserCredentials", If(strUserLDAPToInventory, ""))
            lngRowsInserted = dmCommand.ExecuteNonQuery()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Adds a text parameter to the command with the same text that string concatenation would produce.
    ''' </summary>
    ''' <param name="dmCommand">Command that receives the parameter.</param>
    ''' <param name="strName">Parameter name.</param>
    ''' <param name="objValue">Parameter value.</param>
    Private Sub AddTextParameter(dmCommand As SqliteCommand, strName As String, objValue As Object)
        ' CStr gives the same text that the & operator would produce for the value, so a Boolean
        ' True is stored as the text True. When the value is Nothing, CStr returns Nothing, and
        ' the If turns that into empty text.
        dmCommand.Parameters.AddWithValue(strName, If(CStr(objValue), ""))
    End Sub

    ' <summary>
    ''' Inserts on table Forest all de Information for the forest that is being gathered on the Invertory Module.
    ''' </summary>
    Public Sub InsertForestInformationRecord()
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Insert the forest information on the Forest table.
            strCommand = "Insert Into Forest ("
            strCommand = strCommand & "[IDInventory],[ForestName],[ApplicationPartitions],[ForestMode],[ForestModeLevel],"
            strCommand = strCommand & "[GlobalCatalogs],[NamingRoleOwner],[RootDomain],[Schema],[SchemaRoleOwner],[Sites]"
            strCommand = strCommand & ") Values ("
            ' The forest row is linked to whatever key lngIDInventory holds, so that variable must
            ' already hold the inventory row's key when this runs.
            strCommand = strCommand & lngIDInventory.ToString & ","
            strCommand = strCommand & "@ForestName,"
            strCommand = strCommand & "@ApplicationPartitions,"
            strCommand = strCommand & "@ForestMode,"
            ' GetForestModeLevel's result goes into the SQL text unquoted, so it must be text that
            ' SQLite accepts as a literal value.
            strCommand = strCommand & GetForestModeLevel() & ","
            strCommand = strCommand & "@GlobalCatalogs,"
            strCommand = strCommand & "@NamingRoleOwner,"
            strCommand = strCommand & "@RootDomain,"
            strCommand = strCommand & "@Schema,"
            strCommand = strCommand & "@SchemaRoleOwner,"
            strCommand = strCommand & "@Sites);"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            ' Every @ placeholder in the statement needs a parameter with the same name added
            ' here, and each value is converted to text first.
            AddTextParameter(dmCommand, "@ForestName", GetForestName())
            AddTextParameter(dmCommand, "@ApplicationPartitions", GetForestApplicationPartitions())
            AddTextParameter(dmCommand, "@ForestMode", GetForestMode())
            AddTextParameter(dmCommand, "@GlobalCatalogs", GetForestGlobalCatalogs())
            AddTextParameter(dmCommand, "@NamingRoleOwner", GetForestNamingRoleOwnerName())
            AddTextParameter(dmCommand, "@RootDomain", GetForestRootDomainName())
            AddTextParameter(dmCommand, "@Schema", GetForestSchemaName())
            AddTextParameter(dmCommand, "@SchemaRoleOwner", GetForestSchemaRoleOwnerName())
            AddTextParameter(dmCommand, "@Sites", GetForestSites())
            lngRowsInserted = dmCommand.ExecuteNonQuery()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new domain information on table Domain.
    ''' </summary>
    ''' <param name="objDomain">Domain object</param>
    Public Sub InsertDomainInformationRecord(objDomain As System.DirectoryServices.ActiveDirectory.Domain)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Insert the domain information on the Domain table.
            strCommand = "Insert Into Domain ("
            strCommand = strCommand & "[IDForest],[DomainName],[DomainMode],[DomainModeLevel],[Forest],[InfrastructureRoleOwner],"
            strCommand = strCommand & "[ParentDomainName],[ParentDomainID],[PdcRoleOwner],[RidRoleOwner]"
            strCommand = strCommand & ") Values ("
            ' Links the domain row to the forest key currently held in lngIDForest.
            strCommand = strCommand & lngIDForest.ToString & ","
            strCommand = strCommand & "@DomainName,"
            strCommand = strCommand & "@DomainMode,"
            ' The mode level and the parent domain ID below are spliced in unquoted, like the
            ' forest mode level, and must form valid SQL literals.
            strCommand = strCommand & GetDomainModeLevel(objDomain) & ","
            strCommand = strCommand & "@Forest,"
            strCommand = strCommand & "@InfrastructureRoleOwner,"
            strCommand = strCommand & "@ParentDomainName,"
            strCommand = strCommand & GetParentDomainID(objDomain) & ","
            strCommand = strCommand & "@PdcRoleOwner,"
            strCommand = strCommand & "@RidRoleOwner);"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            ' The domain object is passed to each getter in turn; the getters' results become the
            ' text parameters.
            AddTextParameter(dmCommand, "@DomainName", GetDomainName(objDomain))
            AddTextParameter(dmCommand, "@DomainMode", GetDomainMode(objDomain))
            AddTextParameter(dmCommand, "@Forest", GetDomainForest(objDomain))
            AddTextParameter(dmCommand, "@InfrastructureRoleOwner", GetInfrastructureRoleOwner(objDomain))
            AddTextParameter(dmCommand, "@ParentDomainName", GetParentDomainName(objDomain))
            AddTextParameter(dmCommand, "@PdcRoleOwner", GetPdcRoleOwner(objDomain))
            AddTextParameter(dmCommand, "@RidRoleOwner", GetRidRoleOwner(objDomain))
            lngRowsInserted = dmCommand.ExecuteNonQuery()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new domain controller information on table DomainControllerInformation.
    ''' </summary>
    ''' <param name="lngIDDomain">Domain register ID on DomainINformation table.</param>
    ''' <param name="objDomainController">Domain controller object.</param>
    Public Sub InsertDomainControllerInformationRecord(lngIDDomain As Long, objDomainController As System.DirectoryServices.ActiveDirectory.DomainController)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Insert the domain controller information on the DomainController table.
            strCommand = "Insert Into DomainController ("
            strCommand = strCommand & "[IDDomain],[Name],[Domain],[Forest],[IPAddress],[OSVersion],[CurrentTime],[InboundConnections],"
            strCommand = strCommand & "[OutboundConnections],[Partitions],[Roles],[SiteName],[HighestCommittedUsn],[IsGlobalCatalog],"
            strCommand = strCommand & "[ComputerObjectName],[ServerObjectName],[SiteObjectName]"
            strCommand = strCommand & ") Values ("
            ' Unlike the other parent keys, the domain key comes from the caller rather than from
            ' module-level state.
            strCommand = strCommand & lngIDDomain.ToString & ","
            strCommand = strCommand & "@Name,"
            strCommand = strCommand & "@Domain,"
            strCommand = strCommand & "@Forest,"
            strCommand = strCommand & "@IPAddress,"
            strCommand = strCommand & "@OSVersion,"
            ' Time, connection, USN and global-catalog values all pass through AddTextParameter
            ' below, so they are stored as their text form.
            strCommand = strCommand & "@CurrentTime,"
            strCommand = strCommand & "@InboundConnections,"
            strCommand = strCommand & "@OutboundConnections,"
            strCommand = strCommand & "@Partitions,"
            strCommand = strCommand & "@Roles,"
            strCommand = strCommand & "@SiteName,"
            strCommand = strCommand & "@HighestCommittedUsn,"
            strCommand = strCommand & "@IsGlobalCatalog,"
            strCommand = strCommand & "@ComputerObjectName,"
            strCommand = strCommand & "@ServerObjectName,"
            strCommand = strCommand & "@SiteObjectName"
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            ' Sixteen parameters are added, one for each placeholder after the domain key, and
            ' their names match the placeholders in the statement.
            AddTextParameter(dmCommand, "@Name", GetDCName(objDomainController))
            AddTextParameter(dmCommand, "@Domain", GetDCDomain(objDomainController))
            AddTextParameter(dmCommand, "@Forest", GetDCForest(objDomainController))
            AddTextParameter(dmCommand, "@IPAddress", GetDCIPAddress(objDomainController))
            AddTextParameter(dmCommand, "@OSVersion", GetDCOSVersion(objDomainController))
            AddTextParameter(dmCommand, "@CurrentTime", GetDCCurrentTime(objDomainController))
            AddTextParameter(dmCommand, "@InboundConnections", GetDCInboundConnections(objDomainController))
            AddTextParameter(dmCommand, "@OutboundConnections", GetDCOutboundConnections(objDomainController))
            AddTextParameter(dmCommand, "@Partitions", GetDCPartitions(objDomainController))
            AddTextParameter(dmCommand, "@Roles", GetDCRoles(objDomainController))
            AddTextParameter(dmCommand, "@SiteName", GetDCSiteName(objDomainController))
            AddTextParameter(dmCommand, "@HighestCommittedUsn", GetDCHighestCommittedUsn(objDomainController))
            AddTextParameter(dmCommand, "@IsGlobalCatalog", GetDCIsGlobalCatalog(objDomainController))
            AddTextParameter(dmCommand, "@ComputerObjectName", GetDCComputerObjectName(objDomainController))
            AddTextParameter(dmCommand, "@ServerObjectName", GetDCServerObjectName(objDomainController))
            AddTextParameter(dmCommand, "@SiteObjectName", GetDCSiteObjectName(objDomainController))
            lngRowsInserted = dmCommand.ExecuteNonQuery()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert a object and all its properties into table ADObjects.
    ''' </summary>
    ''' <param name="ADObject">Object objecto.</param>
    Public Sub InsertAdObjects(ADObject As System.DirectoryServices.DirectoryEntry)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String
        ' Tree node built as five strings in order: name, GUID, class name, parent GUID, and a Y/N
        ' flag saying whether the GUID was already stored.
        Dim lstNode As New List(Of String)
        Dim strADObjectName As String = ""
        Dim strADObjectPath As String = ""
        Dim strADObjectSchemaClass As String = ""
        Dim lngADObjectSchemaClass As Long = 0
        Dim strADObjectGuid As String = ""
        Dim strADObjectParentGuid As String = ""
        Dim lngADObjectAttributeCount As Long = 0
        ' Despite its name, this flag records whether a lstClassNames entry for the object's class
        ' was found, not whether the GUID exists.
        Dim blnADObjGuidExists As Boolean
        Dim lstClassName As List(Of String)
        Dim intItemCount As Integer

        Try
            'Get object properties.
            strADObjectName = GetADObjectName(ADObject)
            strADObjectPath = GetADObjectPath(ADObject)
            strADObjectSchemaClass = GetADObjectSchemaClassName(ADObject)

            'Insert on Schema table new class if new.
            InsertSchemaClass(strADObjectSchemaClass)
            ' InsertSchemaClass runs first so the class row exists and this lookup returns its
            ' key. InsertSchemaClass itself treats 0 as "no row".
            lngADObjectSchemaClass = GetIDSchemaClass(strADObjectSchemaClass)

            strADObjectGuid = GetADObjectGuid(ADObject)
            strADObjectParentGuid = GetADObjectParentGuid(ADObject)

            ' The attribute count stored with the object is the number of entries in its property
            ' collection.
            lngADObjectAttributeCount = ADObject.Properties.Count

            'If the object was not inserted or add it now after validating that the record does not already exists.
            If GetIDAdObjectInInventory(strADObjectGuid) = 0 Then
                ' A 0 from GetIDAdObjectInInventory means no stored row has this GUID, so the node
                ' is flagged N. The else branch builds the same node flagged Y.
                lstNode.Add(strADObjectName)
                lstNode.Add(strADObjectGuid)
                lstNode.Add(strADObjectSchemaClass)
                lstNode.Add(strADObjectParentGuid)
                lstNode.Add("N")

                ' This routine only reads lstADObjGUID. GUIDs listed there are neither added to
                ' the tree list nor tallied by class.
                If Not lstADObjGUID.Contains(strADObjectGuid) Then
                    lstTVObjects.Add(lstNode)

                    blnADObjGuidExists = False
                    If lstClassNames.Count > 0 Then
                        ' Each lstClassNames entry is a two-item list holding the class name and
                        ' its count as text. For example, {"user", "4"} becomes {"user", "5"}.
                        For Each lstClassName In lstClassNames
                            If lstClassName(0) = strADObjectSchemaClass Then
                                intItemCount = Convert.ToInt32(lstClassName(1)) + 1
                                lstClassName(1) = intItemCount.ToString()
                                blnADObjGuidExists = True
                                Exit For
                            End If
                        Next
                    End If

                    ' CInt(False) is 0, so this branch runs when no entry matched and starts a new
                    ' entry with count "1".
                    If CInt(blnADObjGuidExists) = CInt(False) Then
                        lstClassName = New List(Of String)
                        lstClassName.Add(strADObjectSchemaClass)
                        lstClassName.Add("1")
                        lstClassNames.Add(lstClassName)
                    End If
                End If

                ' Per-class counters rise only for objects not yet stored, and they rise even when
                ' the GUID is in lstADObjGUID. domainDNS, Domain and publicFolder are not counted,
                ' and any class not listed adds to lngADOtherObjectsCount.
                Select Case strADObjectSchemaClass
                    Case "domainDNS", "Domain"
                        'Do Nothing
                    Case "user"
                        lngADUserCount += 1
                    Case "computer"
                        lngADComputerCount += 1
                    Case "group"
                        lngADGroupCount += 1
                    Case "organizationalUnit"
                        lngADOrganizationalUnitCount += 1
                    Case "dnsNode"
                        lngADDnsNodeCount += 1
                    Case "dnsZone"
                        lngADDnsZoneCount += 1
                    Case "msExchActiveSyncDevice"
                        lngADMsExchActiveSyncDeviceCount += 1
                    Case "contact"
                        lngADContactCount += 1
                    Case "printQueue"
                        lngADPrintQueueCount += 1
                    Case "container"
                        lngADContainerCount += 1
                    Case "publicFolder"
                        'Do Nothing
                    Case Else
                        lngADOtherObjectsCount += 1
                End Select
            Else
                ' Objects already stored get the same tree and class-tally handling with flag Y,
                ' but no per-class counter changes.
                lstNode.Add(strADObjectName)
                lstNode.Add(strADObjectGuid)
                lstNode.Add(strADObjectSchemaClass)
                lstNode.Add(strADObjectParentGuid)
                lstNode.Add("Y")
                If Not lstADObjGUID.Contains(strADObjectGuid) Then
                    lstTVObjects.Add(lstNode)

                    blnADObjGuidExists = False
                    If lstClassNames.Count > 0 Then
                        For Each lstClassName In lstClassNames
                            If lstClassName(0) = strADObjectSchemaClass Then
                                intItemCount = Convert.ToInt32(lstClassName(1)) + 1
                                lstClassName(1) = intItemCount.ToString()
                                blnADObjGuidExists = True
                                Exit For
                            End If
                        Next
                    End If

                    If CInt(blnADObjGuidExists) = CInt(False) Then
                        lstClassName = New List(Of String)
                        lstClassName.Add(strADObjectSchemaClass)
                        lstClassName.Add("1")
                        lstClassNames.Add(lstClassName)
                    End If
                End If
            End If

            'Insert ADObject
            strCommand = "Insert Into ADObject ("
            strCommand = strCommand & "[IDDomainController], [Name], [Path], [IDSchemaClass], [ObjectGUID], [ObjectParentGUID], [ObjectAttributeCount]"
            strCommand = strCommand & ") Values ("
            ' The ADObject row is written in both branches, so an object already present gets
            ' another row tied to the current domain controller key.
            strCommand = strCommand & lngIDDomainController.ToString & ","
            strCommand = strCommand & "@Name,"
            strCommand = strCommand & "@Path,"
            ' The class key and the attribute count are spliced in as numbers, while name, path
            ' and GUIDs go through parameters.
            strCommand = strCommand & lngADObjectSchemaClass.ToString & ","
            strCommand = strCommand & "@ObjectGUID,"
            strCommand = strCommand & "@ObjectParentGUID,"
            strCommand = strCommand & lngADObjectAttributeCount.ToString
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            AddTextParameter(dmCommand, "@Name", strADObjectName)
            AddTextParameter(dmCommand, "@Path", strADObjectPath)
            ' Both GUIDs are stored in upper case. The in-memory node above keeps them as the
            ' getters returned them.
            AddTextParameter(dmCommand, "@ObjectGUID", strADObjectGuid.ToUpper)
            AddTextParameter(dmCommand, "@ObjectParentGUID", strADObjectParentGuid.ToUpper)
            lngRowsInserted = dmCommand.ExecuteNonQuery()

            ' Lets the window process pending messages between rows, so UI events can run in the
            ' middle of an inventory pass.
            Application.DoEvents()

            ' The node list stays referenced by lstTVObjects when it was added there; this only
            ' clears the local variable.
            lstNode = Nothing

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts into table SchemaClass the Active Directory object class name.
    ''' </summary>
    ''' <param name="strSchemaClass"></param>
    Public Sub InsertSchemaClass(strSchemaClass As String)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String
        Dim strClassDescription As String = ""

        Try
            ' A 0 result means the class name has no row yet, so each distinct name is inserted
            ' once across repeated calls.
            If GetIDSchemaClass(strSchemaClass) = 0 Then
                ' The description is fetched only for a new class, which avoids a lookup for names
                ' already stored.
                strClassDescription = GetSchemaClassDescription(strSchemaClass)

                'Insert SchemaClass
                strCommand = "Insert Into SchemaClass ("
                strCommand = strCommand & "[SchemaClassName], [ClassDescription]"
                strCommand = strCommand & ") Values ("
                strCommand = strCommand & "@SchemaClassName,"
                strCommand = strCommand & "@ClassDescription"
                strCommand = strCommand & ");"

                dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
                AddTextParameter(dmCommand, "@SchemaClassName", strSchemaClass)
                AddTextParameter(dmCommand, "@ClassDescription", strClassDescription)
                lngRowsInserted = dmCommand.ExecuteNonQuery()
            End If

            ' Runs on both paths, including when the class already existed and nothing was
            ' inserted.
            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert into table AttributeName the name(name) and description
    ''' </summary>
    ''' <param name="strParamName">Parameter name.</param>
    Public Sub InsertAttibute(strParamName As String)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String = ""
        Dim strParamDescription As String = ""

        Try
            ' Same existence test as for schema classes: an attribute name is inserted, with its
            ' description, only when GetIDName returns 0.
            If GetIDName(strParamName) = 0 Then
                strParamDescription = GetAttributeDescription(strParamName)

                'Insert AttributeName
                strCommand = "Insert Into AttributeName ("
                strCommand = strCommand & "[Name], [Description]"
                strCommand = strCommand & ") Values ("
                strCommand = strCommand & "@Name,"
                strCommand = strCommand & "@Description"
                strCommand = strCommand & ");"

                dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
                AddTextParameter(dmCommand, "@Name", strParamName)
                AddTextParameter(dmCommand, "@Description", strParamDescription)
                lngRowsInserted = dmCommand.ExecuteNonQuery()
            End If

            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert a new register into table AttributeValue.
    ''' </summary>
    ''' <param name="strParamPropertyValue">Attibutes value.</param>
    Public Sub InsertValue(strParamPropertyValue As String)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String = ""

        Try
            ' Values are de-duplicated by their exact text, so identical values from different
            ' objects share one AttributeValue row.
            If GetIDValue(strParamPropertyValue) = 0 Then
                'Insert AttributeValue
                strCommand = "Insert Into AttributeValue ("
                strCommand = strCommand & "[Value]"
                strCommand = strCommand & ") Values ("
                strCommand = strCommand & "@Value"
                strCommand = strCommand & ");"

                dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
                AddTextParameter(dmCommand, "@Value", strParamPropertyValue)
                lngRowsInserted = dmCommand.ExecuteNonQuery()
            End If

            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert domain controller ADObject on table DCADObjects table on database.
    ''' </symmary>
    ''' <param name="lngIDAdObject"></param>
    Public Sub InsertDCADObject(lngIDAdObject As Long)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Inserts ADObjects atributes table data on database acording to paramaters for the forest to inventory module is gathering.
            strCommand = "Insert Into DCADObjects ("
            strCommand = strCommand & "[IDInventory], [IDDomainDC], [IDAdObject]"
            strCommand = strCommand & ") Values ("
            strCommand = strCommand & lngIDInventory.ToString & ","
            ' The domain controller key comes from module-level state and the object key from the
            ' caller; all three keys are concatenated as numbers.
            strCommand = strCommand & lngIDDomainController & ","
            strCommand = strCommand & lngIDAdObject
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            lngRowsInserted = dmCommand.ExecuteNonQuery()

            'Allows the user to interact with other components while proccess are executing and keeps the GUI interation.
            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert properties and attributes of the ADObject.
    ''' </summary>
    ''' <param name="lngParamIDAdObject"></param>
    ''' <param name="lngParamIDName"></param>
    ''' <param name="lngParamIDValue"></param>
    ''' <param name="strParamPropertyDataType"></param>
    Public Sub InsertADObjectsAttributes(lngParamIDAdObject As Long, lngParamIDName As Long, lngParamIDValue As Long, strParamPropertyDataType As List(Of String))
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Inserts ADObjects atributes table data on database acording to paramaters for the forest to inventory module is gathering.
            strCommand = "Insert Into ADObjectAttribute ("
            strCommand = strCommand & "[IDAdObject], [IDName], [IDValue], [AttributeType]"
            strCommand = strCommand & ") Values ("
            strCommand = strCommand & lngParamIDAdObject & ","
            strCommand = strCommand & lngParamIDName & ","
            strCommand = strCommand & lngParamIDValue & ","
            'Attribute type on ADObject attributes. If multivalued = TRUE, singlevalued = FALSE
            strCommand = strCommand & "@AttributeType"
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            ' The type text joins list items in the order 2, 3, 4, 0, 1 with " - ". For example,
            ' {"a","b","c","d","e"} gives "c - d - e - a - b". A list with fewer than five items
            ' throws, and the error is logged with no row written.
            AddTextParameter(dmCommand, "@AttributeType", strParamPropertyDataType(2) & " - " & strParamPropertyDataType(3) & " - " & strParamPropertyDataType(4) & " - " & strParamPropertyDataType(0) & " - " & strParamPropertyDataType(1))
            ' The counter below is incremented only after the insert succeeds, because an
            ' exception skips straight to the catch block.
            lngRowsInserted = dmCommand.ExecuteNonQuery()

            'Increase ADObjecs atrributes insert counter for informational purposes.
            lngADObjPropertiesCount += 1

            'Allows the user to interact with other components while proccess are executing and keeps the GUI interation.
            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Insert a register on DCADObjectsAttributes table on database.
    ''' </summary>
    ''' <param name="lngIDAdObject">ID ADObject register on ADObjects table on database.</param>
    ''' <param name="lngIDAdObjectAttribute">ID ADObject attribute register on ADObjectsAttributes table on database.</param>
    Public Sub InsertDCADObjectAttributes(lngIDAdObject As Long, lngIDAdObjectAttribute As Long)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String

        Try
            'Inserts ADObjects atributes table data on database acording to paramaters for the forest to inventory module is gathering.
            strCommand = "Insert Into DCADObjectsAttributes ("
            strCommand = strCommand & "[IDInventory], [IDDomainDC], [IDAdObject], [IDAdObjectAttribute]"
            strCommand = strCommand & ") Values ("
            ' Keys are concatenated in the column order inventory, domain controller, object,
            ' attribute; the last two come from the caller.
            strCommand = strCommand & lngIDInventory & ","
            strCommand = strCommand & lngIDDomainController & ","
            strCommand = strCommand & lngIDAdObject & ","
            strCommand = strCommand & lngIDAdObjectAttribute
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            lngRowsInserted = dmCommand.ExecuteNonQuery()

            'Allows the user to interact with other components while proccess are executing and keeps the GUI interation.
            Application.DoEvents()

        Catch exException As Exception
            InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a error log register on table ErrorLog.
    ''' </summary>
    ''' <param name="strMethodName"></param>
    ''' <param name="strMethodType"></param>
    ''' <param name="exException"></param>
    Public Sub InsertErrorLog(strMethodName As String, strMethodType As String, exException As Exception)
        Dim lngRowsInserted As Long
        Dim dmCommand As SqliteCommand
        Dim strCommand As String
        Dim strStack As String
        Dim strErrorMessage As String
        Dim strParsedStack() As String

        Try
            ' If the exception has no stack trace, calling Replace on Nothing throws, and the
            ' catch block below handles it.
            strStack = exException.StackTrace
            ' Flattens the trace to one line. Replace makes a single pass, so three spaces shrink
            ' to two rather than one.
            strStack = strStack.Replace(vbLf, " ")
            strStack = strStack.Replace(vbCr, " ")
            strStack = strStack.Replace("& vbCrLf &", " ")
            strStack = strStack.Replace("  ", " ")

            strErrorMessage = exException.Message

            strParsedStack = Split(strStack, ":")

            'Inserts ErrorLog table register on database.
            strCommand = "Insert Into ErrorLog ("
            strCommand = strCommand & "[ErrorDateTime], [ErrorDescription], [MethodName], [MethodType], [ProgramCode], [LineNumber], [StackTrace]"
            strCommand = strCommand & ") Values ("
            ' The log time uses the same quoted "u" format as the other timestamp columns.
            strCommand = strCommand & "'" & Date.Now.ToString("u") & "',"
            strCommand = strCommand & "@ErrorDescription,"
            strCommand = strCommand & "@MethodName,"
            strCommand = strCommand & "@MethodType,"
            strCommand = strCommand & "@ProgramCode,"
            strCommand = strCommand & "@LineNumber,"
            strCommand = strCommand & "@StackTrace"
            strCommand = strCommand & ");"

            dmCommand = New SqliteCommand(strCommand, sqlDBConnection)
            AddTextParameter(dmCommand, "@ErrorDescription", strErrorMessage)
            AddTextParameter(dmCommand, "@MethodName", strMethodName)
            AddTextParameter(dmCommand, "@MethodType", strMethodType)
            ' Only the three-piece case stores the flattened trace. Longer traces produce more
            ' pieces and fall to the else branch, which keeps the original trace and leaves code
            ' and line empty.
            If strParsedStack.Length = 3 Then
                AddTextParameter(dmCommand, "@ProgramCode", strParsedStack(1))
                AddTextParameter(dmCommand, "@LineNumber", strParsedStack(2))
                AddTextParameter(dmCommand, "@StackTrace", strStack)
            Else
                AddTextParameter(dmCommand, "@ProgramCode", "")
                AddTextParameter(dmCommand, "@LineNumber", "")
                AddTextParameter(dmCommand, "@StackTrace", exException.StackTrace)
            End If
            ' This insert uses the same shared connection as the failed operation that triggered
            ' logging.
            lngRowsInserted = dmCommand.ExecuteNonQuery()

            'Allows the user to interact with other components while proccess are executing and keeps the GUI interation.
            Application.DoEvents()

        Catch exException2 As Exception
            ' The counter is shared across calls. The first failure makes it 1 and retries once to
            ' log the logger's own error.
            intErrorLogExecutionIteration += 1

            'If more than 1 recursice call to InsertErrorLog method end the recursion.
            If intErrorLogExecutionIteration < 2 Then
                ' The nested call logs exException2 under this routine's own name; a failure
                ' inside it raises the counter to 2.
                InsertErrorLog(MethodBase.GetCurrentMethod().Name, "Procedure", exException2)
            Else
                ' At 2 the nested call exits without a reset, and the outer call, after its nested
                ' call returns, sets the counter back to 0.
                Exit Sub
            End If

            'Reset counter.
            intErrorLogExecutionIteration = 0
        End Try
    End Sub

End Module
