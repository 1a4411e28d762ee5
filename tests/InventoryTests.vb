''' <summary>
''' Integration tests that inventory the test domain corp.example.test and check, through
''' QueryScalar, what the program stored in its SQLite tables. Most tests start from
''' StartWithInventory. DomainWhosePasswordsNeverExpireIsStoredWhole takes the steps itself, in
''' order: a new database, LogIn with the password change, SetDCLogon with the AD_DC_PASSWORD value,
''' then ExecuteInventory. StoredValue goes from an object's name through ADObjectAttribute to its
''' AttributeName and AttributeValue rows. One test changes the domain's maxPwdAge with ldapmodify
''' and restores it in Finally, so the domain is state shared with the other tests.
''' </summary>
Public Class InventoryTests

    ''' <summary>
    ''' The text stored for one attribute of one inventoried object, found by its name.
    ''' </summary>
    Private Function StoredValue(ByVal strObjectName As String, ByVal strAttribute As String) As Object
        ' Matches the object name case-insensitively with CN= put in front, so it finds only
        ' objects stored under a CN= name; both strings go straight into the SQL text.
        Return QueryScalar("SELECT AV.Value FROM ADObject O INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) " &
                           "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                           "WHERE UPPER(O.Name) = UPPER('CN=" & strObjectName & "') AND UPPER(AN.Name) = UPPER('" & strAttribute & "');")
    End Function

    <Fact>
    Public Sub InventoryOfTheDomainStoresItsObjectsAndAttributes()
        StartWithInventory()

        Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM Inventory;"))
        Assert.Equal("corp.example.test", QueryScalar("SELECT ForestName FROM Forest;"))
        Assert.Equal("corp.example.test", QueryScalar("SELECT DomainName FROM Domain;"))
        Assert.Equal("dc1.corp.example.test", QueryScalar("SELECT LOWER(Name) FROM DomainController;"))
        ' RootDSE is stored once, as an object of its own.
        Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM ADObject WHERE UPPER(Name) = 'ROOTDSE';"))
        For Each strUser As String In {"Alice Smith", "Carol White", "Grace Hall", "Dave Brown"}
            Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM ADObject WHERE Name = 'CN=" & strUser & "';"))
        Next
        Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM ADObject WHERE Name = 'OU=Sales';"))
        Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM ADObject WHERE Name = 'CN=SRV-SQL01';"))

        ' A disabled user, a locked-out one, and the object's GUID as its key.
        Assert.Equal("1", StoredValue("Carol White", "UAC_02_ACCOUNTDISABLE"))
        Assert.Equal("0", StoredValue("Alice Smith", "UAC_02_ACCOUNTDISABLE"))
        Assert.Equal("True", StoredValue("Grace Hall", "AccountLocked"))
        Assert.NotEqual("True", StoredValue("Alice Smith", "AccountLocked"))
        ' ObjectGUID is stored as upper-case hex in 8-4-4-4-12 groups, without braces.
        Dim strGuid As String = QueryScalar("SELECT ObjectGUID FROM ADObject WHERE Name = 'CN=Alice Smith';")
        Assert.Matches("^[0-9A-F]{8}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{4}-[0-9A-F]{12}$", strGuid)
        ' Values as GetValPropVIII stores them, and the forest as ADFunctions reads it.
        Assert.Equal(strGuid, StoredValue("Alice Smith", "objectGUID"))
        Assert.Matches("^S-1-5-21-\d+-\d+-\d+-\d+$", StoredValue("Alice Smith", "objectSid"))
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\dZ$", StoredValue("Alice Smith", "whenCreated"))
        Assert.Matches("^\d{4}-\d\d-\d\d \d\d:\d\d:\d\dZ$", StoredValue("Alice Smith", "pwdLastSet"))
        ' 512 is NORMAL_ACCOUNT alone; the disabled flag would add 2.
        Assert.Equal("512", StoredValue("Alice Smith", "userAccountControl"))
        Assert.Equal("Alice's iPad", QueryScalar("SELECT AV.Value FROM AttributeValue AV INNER JOIN ADObjectAttribute A ON (A.IDValue = AV.IDValue) " &
                                                 "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) WHERE AN.Name = 'msExchDeviceFriendlyName' AND AV.Value LIKE 'Alice%';"))
        ' ForestMode, ForestModeLevel and the global catalog list are joined with spaces, and the
        ' list ends in a semicolon after its one server.
        Assert.Equal("Windows2008R2Forest 4 dc1.corp.example.test;", QueryScalar("SELECT ForestMode || ' ' || ForestModeLevel || ' ' || GlobalCatalogs FROM Forest;"))
    End Sub

    <Fact>
    Public Sub DomainWhosePasswordsNeverExpireIsStoredWhole()
        ' A domain whose passwords never expire holds the lowest Long in maxPwdAge.
        Dim SetMaxPwdAge = Sub(strValue As String)
                               ' Binds simply (-x) as user@domain with the domain password and
                               ' reads the change as LDIF from standard input.
                               Dim psiModify As New ProcessStartInfo("ldapmodify", "-x -H ldap://" & Environment.GetEnvironmentVariable("AD_DC_SERVER") &
                                                                     " -D " & Environment.GetEnvironmentVariable("AD_DC_USER") & "@" & Environment.GetEnvironmentVariable("AD_DC_DOMAIN") &
                                                                     " -w " & Environment.GetEnvironmentVariable("AD_DC_PASSWORD")) With {.UseShellExecute = False, .RedirectStandardInput = True}
                               Using prcModify As Process = Process.Start(psiModify)
                                   ' Replaces maxPwdAge on the domain head object; each LDIF line
                                   ' ends in LF.
                                   prcModify.StandardInput.Write("dn: DC=corp,DC=example,DC=test" & vbLf & "changetype: modify" & vbLf & "replace: maxPwdAge" & vbLf & "maxPwdAge: " & strValue & vbLf)
                                   prcModify.StandardInput.Close()
                                   prcModify.WaitForExit()
                                   ' A non-zero exit means the domain refused the change, which
                                   ' fails the test, here or in the restore.
                                   Assert.Equal(0, prcModify.ExitCode)
                               End Using
                           End Sub
        SetMaxPwdAge("-9223372036854775808")
        Try
            ' A fresh database and logon, so the inventory reads the domain with the changed
            ' value.
            StartWithNewDatabase()
            LogIn("Secret1!", "Secret1!")
            SetDCLogon(Environment.GetEnvironmentVariable("AD_DC_PASSWORD"))
            Assert.True(ExecuteInventory(True))
            ' The attributes read after maxPwdAge are stored too.
            Assert.Matches("^S-1-5-21-\d+-\d+-\d+$", QueryScalar("SELECT AV.Value FROM ADObject O INNER JOIN ADObjectAttribute A ON (O.IDAdObject = A.IDAdObject) " &
                                                             "INNER JOIN AttributeName AN ON (A.IDName = AN.IDName) INNER JOIN AttributeValue AV ON (A.IDValue = AV.IDValue) " &
                                                             "WHERE UPPER(O.Name) = 'DC=CORP' AND AN.Name = 'objectSid';"))
        Finally
            ' Restores the value: maxPwdAge counts negative 100-nanosecond intervals, so
            ' -36288000000000 is 42 days.
            SetMaxPwdAge("-36288000000000")
        End Try
    End Sub

    <Fact>
    Public Sub UnlicensedInventoryKeepsTheTrialLimitPerKind()
        StartWithInventory()
        ' The domain holds more groups than the limit; users stay below it.
        Assert.Equal(CLng(intMaxTrialObjects), QueryScalar("SELECT COUNT(*) FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) WHERE SC.SchemaClassName = 'group';"))
        Assert.True(CLng(QueryScalar("SELECT COUNT(*) FROM ADObject O INNER JOIN SchemaClass SC ON (O.IDSchemaClass = SC.IDSchemaClass) WHERE SC.SchemaClassName = 'user';")) < intMaxTrialObjects)
    End Sub

    <Fact>
    Public Sub WrongPasswordStoresNothing()
        StartWithNewDatabase()
        SetDCLogon("wrong password")
        ' An account the domain does not hold: no real account's failed-logon data changes.
        strUserLDAPToInventory = "no.such.user"

        ' The failed bind makes ExecuteInventory return False and leaves both Inventory and
        ' ADObject empty.
        Assert.False(ExecuteInventory(True))
        Assert.Equal(0L, QueryScalar("SELECT COUNT(*) FROM Inventory;"))
        Assert.Equal(0L, QueryScalar("SELECT COUNT(*) FROM ADObject;"))
    End Sub

End Class
