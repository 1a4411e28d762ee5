' Builds the program's SQLite schema on the shared sqlDBConnection. Each Create method checks
' sqlite_master for its table and only creates it when it is missing; in that case it also adds
' the table's indexes and, for some tables, calls the matching Inicialize method.
' CreateSQLiteDBTables runs them in a fixed order: first ErrorLog, then the descriptive and
' reference tables, then AppUsers, then the chain Inventory, Forest, Domain, DomainController that
' the foreign keys link. Each method catches its own exception and hands it to
' InsertRecords.InsertErrorLog, so one failing table does not stop the others. Running the set
' again against an existing database leaves every table that is already present untouched.
Imports Microsoft.Data.Sqlite
Imports System.Reflection

Partial Module CreateTables
    ''' <summary>
    ''' Calls each table creator once. ErrorLog is created before every method whose Catch reports
    ''' to InsertRecords.InsertErrorLog, and every parent table of the foreign key chain is created
    ''' before its child (AppUsers, then Inventory, Forest, Domain, DomainController). Each call
    ''' handles its own failure, so this sub returns normally even when some tables were not
    ''' created, and its result cannot tell the caller which ones failed. The commands need
    ''' sqlDBConnection to be open already; Microsoft.Data.Sqlite throws on a closed connection, and
    ''' that exception is caught inside each method.
    ''' </summary>
    Public Sub CreateSQLiteDBTables()
        CreateTErrorLog()
        CreateTRegTempExec()
        CreateTADClassDesc()
        CreateTADAttributeDesc()
        CreateTWellKnownSIDs()
        CreateTKnownSPNs()
        CreateTOSVersions()
        CreateTClassAttributeRiskLevel()
        CreateTAppUsers()
        CreateTInventory()
        CreateTForest()
        CreateTDomain()
        CreateTDomainController()
        CreateTSchemaClass()
        CreateTADObject()
        CreateTAttributeName()
        CreateTAttributeValue()
        CreateTADObjectAttribute()
    End Sub

    ''' <summary>
    ''' Creates the table for logged exceptions. This one uses a bare CREATE TABLE without IF NOT
    ''' EXISTS, so the sqlite_master check is the only guard against an "already exists" error on
    ''' later runs.
    ''' </summary>
    Public Sub CreateTErrorLog()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            ' Looks for a row of type 'table' with exactly this name. If no rows come back,
            ' TableExists stays False and the branch below creates the table. If one row named
            ' ErrorLog comes back, TableExists becomes True and creation is skipped. Both the
            ' WHERE filter and the loop comparison are case-sensitive text matches.
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ErrorLog';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "ErrorLog" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE ErrorLog ("
                ' AUTOINCREMENT on an INTEGER PRIMARY KEY stops SQLite from reusing ids. For
                ' example, with rows 1, 2 and 3, deleting 3 and inserting again yields 4, not 3.
                ' AUTOINCREMENT is only accepted on an INTEGER PRIMARY KEY column.
                sqlStatement += "IDError INTEGER NOT NULL CONSTRAINT PK_ErrorLog PRIMARY KEY AUTOINCREMENT,"
                ' SQLite has no date type, so the timestamp is stored as text, and sorting by it
                ' is chronological only if the writer uses a format that sorts as text.
                sqlStatement += "ErrorDateTime    TEXT,"
                sqlStatement += "ErrorDescription TEXT,"
                sqlStatement += "MethodName       TEXT,"
                sqlStatement += "MethodType       TEXT,"
                sqlStatement += "ProgramCode      TEXT,"
                sqlStatement += "LineNumber       TEXT,"
                sqlStatement += "StackTrace       TEXT"
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            ' Any error from the check or the DDL ends here and is not rethrown. The reflected
            ' method name (here "CreateTErrorLog") and the fixed label "Procedure" are passed
            ' along with the exception.
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a timing table. It declares no primary key, so rows are keyed only by SQLite's
    ''' implicit rowid, and it gets no indexes and no Inicialize call.
    ''' </summary>
    Public Sub CreateTRegTempExec()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='RegTempExec';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "RegTempExec" Then TableExists = True
            Loop
            If TableExists = False Then
                ' IF NOT EXISTS means that, if a table with this name in a different letter case
                ' already exists, the statement does nothing instead of failing. SQLite table
                ' names are case-insensitive, while the check above compares exact case.
                sqlStatement = "CREATE TABLE IF NOT EXISTS RegTempExec ("
                sqlStatement += "Procedure   TEXT,"
                sqlStatement += "IniDateTime TEXT,"
                sqlStatement += "EndDateTime TEXT,"
                sqlStatement += "Duration    INTEGER"
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the class description table and its case-insensitive name index, then calls
    ''' InicializeTADClassDesc on the run that creates it.
    ''' </summary>
    Public Sub CreateTADClassDesc()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ADClassDesc';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "ADClassDesc" Then TableExists = True
            Loop
            ' Index creation and seeding sit inside this branch, so they run only on the run that
            ' creates the table. A table that already exists never gets new indexes here. If
            ' seeding throws partway, the table stays empty, and later runs see it as
            ' existing and do not seed it again.
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS ADClassDesc ("
                sqlStatement += "ClassName        TEXT,"
                sqlStatement += "ClassDescription TEXT,"
                ' SQLite has no boolean storage type. A column declared BOOLEAN gets NUMERIC
                ' affinity, so true and false are normally kept as the integers 1 and 0.
                sqlStatement += "LDAPClass        BOOLEAN,"
                sqlStatement += "MSADClass        BOOLEAN"
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' This is an expression index on UPPER(ClassName). SQLite uses it only when a
                ' query filters on the same expression, e.g. WHERE UPPER(ClassName) =
                ' UPPER('user'), which matches 'User' and 'USER' alike. A plain WHERE ClassName =
                ' 'user' cannot use it. UPPER folds only ASCII letters.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ADClassDesc_ClassName ON ADClassDesc (UPPER(ClassName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTADClassDesc()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the attribute description table: a name and description, two Boolean flags, and
    ''' columns for schema properties such as syntax, single-value and replication flags, and the
    ''' range limits. It adds the same kind of uppercase name index as ADClassDesc.
    ''' </summary>
    Public Sub CreateTADAttributeDesc()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ADAttributeDesc';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "ADAttributeDesc" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS ADAttributeDesc ("
                sqlStatement += "AttributeName        TEXT, "
                sqlStatement += "AttributeDescription TEXT, "
                sqlStatement += "LDAPAttribute        Boolean, "
                sqlStatement += "MSADAttribute        Boolean, "
                sqlStatement += "cn                   TEXT, "
                sqlStatement += "attributeID          TEXT, "
                sqlStatement += "attributeSyntax      TEXT, "
                sqlStatement += "oMSyntax             TEXT, "
                sqlStatement += "PropertyType         TEXT, "
                sqlStatement += "isSingleValued       Boolean, "
                sqlStatement += "adminDisplayName     TEXT, "
                sqlStatement += "adminDescription     TEXT, "
                sqlStatement += "isReplicated         Boolean, "
                sqlStatement += "isCritical           Boolean, "
                ' The range limits are declared TEXT, so comparing them directly compares strings.
                ' For example, '100' is less than '20'.
                sqlStatement += "rangeUpper           TEXT, "
                sqlStatement += "rangeLower           TEXT "
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Like the ADClassDesc index, this one helps only lookups written as
                ' UPPER(AttributeName) = UPPER(value).
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ADAttributeDesc_AttributeName ON ADAttributeDesc (UPPER(AttributeName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' This call is inside the creation branch like the other Inicialize calls. With
                ' the empty body at the end of this module, the table ends up with its index and
                ' no rows.
                InicializeTADAttributeDesc()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the well-known SID reference table with four indexes, then calls
    ''' InicializeTWellKnownSIDs. The indexes and that call happen only on the run that creates the
    ''' table.
    ''' </summary>
    Public Sub CreateTWellKnownSIDs()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='WellKnownSIDs';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "WellKnownSIDs" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS WellKnownSIDs ("
                ' NOT NULL together with the table-level AUTOINCREMENT key below means SQLite
                ' assigns the id when an insert omits it.
                sqlStatement += "IDWellKnownSID INTEGER NOT NULL, "
                sqlStatement += "WellKnownSID   TEXT, "
                sqlStatement += "SID            TEXT, "
                sqlStatement += "RID            TEXT, "
                sqlStatement += "Constant       TEXT, "
                sqlStatement += "SIDName        TEXT, "
                sqlStatement += "Description    TEXT, "
                sqlStatement += "ObjectType     TEXT, "
                sqlStatement += "Privileged     Boolean, "
                ' PRIMARY KEY(column AUTOINCREMENT) in the table-constraint form behaves the same
                ' as the column-level form used in ErrorLog. It still requires the column to be
                ' declared INTEGER.
                sqlStatement += "CONSTRAINT PK_WellKnownSID PRIMARY KEY(IDWellKnownSID AUTOINCREMENT) "
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' The composite index serves filters on SID alone or on SID and RID together,
                ' because SQLite can use the leftmost column of an index by itself. A filter on
                ' RID alone cannot use it. These two columns are compared exactly, not through
                ' UPPER.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_WellKnownSID_SID_RID ON WellKnownSIDs (SID,RID);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_WellKnownSID_SIDName ON WellKnownSIDs (UPPER(SIDName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_WellKnownSID_ObjectType ON WellKnownSIDs (UPPER(ObjectType));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Privileged is a NUMERIC-affinity flag, so this index serves filters such as
                ' WHERE Privileged = 1.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_WellKnownSID_Privileged ON WellKnownSIDs (Privileged);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTWellKnownSIDs()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the known service principal name table (id, SPN name, application), adds an
    ''' uppercase index on the name, then calls InicializeTKnownSPNs.
    ''' </summary>
    Public Sub CreateTKnownSPNs()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='KnownSPNs';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "KnownSPNs" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS KnownSPNs ("
                sqlStatement += "IDKnownSPN  INTEGER NOT NULL, "
                sqlStatement += "SPNName     TEXT, "
                sqlStatement += "Application TEXT, "
                sqlStatement += "CONSTRAINT PK_WellKnownSID PRIMARY KEY(IDKnownSPN AUTOINCREMENT) "
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Case-insensitive lookups by SPN must be written as UPPER(SPNName) = UPPER(value)
                ' to use this index.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_KnownSPN_SPNName ON KnownSPNs (UPPER(SPNName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTKnownSPNs()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the operating system version table, adds five uppercase expression indexes, then
    ''' calls InicializeTOSVersions, all on the creating run only.
    ''' </summary>
    Public Sub CreateTOSVersions()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='OSVersions';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "OSVersions" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS OSVersions ("
                sqlStatement += "IDOSVersion     INTEGER NOT NULL, "
                sqlStatement += "OSType          TEXT, "
                sqlStatement += "OSName          TEXT, "
                ' Release and end-of-support dates are stored as TEXT, so range filters on them
                ' work only if the stored format sorts as text.
                sqlStatement += "OSReleaseDate   TEXT, "
                sqlStatement += "OSVersion       TEXT, "
                sqlStatement += "OSVersionNumber TEXT, "
                ' Version and build numbers are TEXT, so they compare as strings. For example,
                ' '9600' sorts after '17763' because '9' is greater than '1'. Numeric ordering
                ' needs a CAST in the query.
                sqlStatement += "OSBuildNumber   TEXT, "
                sqlStatement += "OSEndOfSupport  TEXT, "
                sqlStatement += "CONSTRAINT PK_WellKnownSID PRIMARY KEY(IDOSVersion AUTOINCREMENT) "
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_OSVersions_OSType ON OSVersions (UPPER(OSType));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_OSVersions_OSName ON OSVersions (UPPER(OSName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' These indexes help only queries that wrap the column in UPPER, e.g.
                ' UPPER(OSBuildNumber) = '17763'.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_OSVersions_OSBuildNumber ON OSVersions (UPPER(OSBuildNumber));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_OSVersions_OSEndOfSupport ON OSVersions (UPPER(OSEndOfSupport));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_OSVersions_OSVersionNumber ON OSVersions (UPPER(OSVersionNumber));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTOSVersions()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the table that links a class, an attribute and a test name to risk levels, adds four
    ''' uppercase indexes, then calls InicializeTClassAttributeRiskLevel.
    ''' </summary>
    Public Sub CreateTClassAttributeRiskLevel()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='ClassAttributeRiskLevel';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "ClassAttributeRiskLevel" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE ClassAttributeRiskLevel ("
                sqlStatement += "IDClassAttributeRiskLevel INTEGER NOT NULL CONSTRAINT PK_ClassAttributeRiskLevel PRIMARY KEY AUTOINCREMENT,"
                sqlStatement += "Class                       TEXT,"
                sqlStatement += "Attribute                   TEXT,"
                sqlStatement += "TestName                    TEXT,"
                ' Each test row holds two separate level and description pairs, one for the
                ' _Enabled columns and one for the _Disable columns. A reader picks the pair by
                ' the condition the suffix names.
                sqlStatement += "TestRiskLevel_Enabled       INTEGER,"
                sqlStatement += "TestRiskDescription_Enabled TEXT,"
                sqlStatement += "TestRiskLevel_Disable       INTEGER,"
                sqlStatement += "TestRiskDescription_Disable TEXT"
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ClassAttributeRiskLevel_Class ON ClassAttributeRiskLevel (UPPER(Class));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Lookups by class and test name use this two-column index only when both sides
                ' are written with UPPER.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ClassAttributeRiskLevel_Class_TestName ON ClassAttributeRiskLevel (UPPER(Class),UPPER(TestName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ClassAttributeRiskLevel_Attribute ON ClassAttributeRiskLevel (UPPER(Attribute));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' The three-column index covers exact case-insensitive lookups of one class,
                ' attribute and test. SQLite can also use its leftmost columns on their own.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_ClassAttributeRiskLevel_Class_Attribute_TestName ON ClassAttributeRiskLevel (UPPER(Class),UPPER(Attribute),UPPER(TestName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTClassAttributeRiskLevel()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the application user table with a unique login name and two indexes, then calls
    ''' InicializeTAppUsers on the creating run.
    ''' </summary>
    Public Sub CreateTAppUsers()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='AppUsers';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "AppUsers" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE AppUsers ("
                sqlStatement += "IDAppUser               INTEGER NOT NULL,"
                ' UNIQUE makes an insert with a name already present fail with a constraint error.
                ' The comparison uses the default binary collation, so 'Admin' and 'admin' can
                ' both be stored. The UPPER index below is not unique and does not prevent that.
                sqlStatement += "AppUserName             TEXT NOT NULL UNIQUE,"
                sqlStatement += "AppUserPassword         TEXT,"
                sqlStatement += "AppUserFirstName        TEXT,"
                sqlStatement += "AppUserlastName         TEXT,"
                sqlStatement += "AppUserEmail            TEXT,"
                ' The admin, enabled and registration fields are TEXT rather than Boolean, so they
                ' hold whatever text the writer supplies and are compared as text.
                sqlStatement += "AppUserIsAdmin          TEXT,"
                sqlStatement += "AppUserEnabled          TEXT,"
                sqlStatement += "AppUserRegistrationDate TEXT,"
                sqlStatement += "PRIMARY KEY(IDAppUser AUTOINCREMENT)"
                sqlStatement += ");"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' IDAppUser is the INTEGER PRIMARY KEY, so it is the rowid itself. Lookups by it
                ' go through the table's own key, separate from this index.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_AppUsers_IDAppUser ON AppUsers (IDAppUser);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_AppUsers_AppUserName ON AppUsers (UPPER(AppUserName));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                InicializeTAppUsers()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the table for one inventory run per row, tied to the application user who ran it. It
    ''' has no Inicialize call, so it starts empty.
    ''' </summary>
    Public Sub CreateTInventory()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='Inventory';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "Inventory" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS Inventory ("
                ' Every inventory row must carry a user id, and the foreign key at the end of the
                ' statement points it at AppUsers.IDAppUser.
                sqlStatement += "IDAppUser       INTEGER NOT NULL,"
                sqlStatement += "IDInventory     INTEGER NOT NULL CONSTRAINT PK_Inventory PRIMARY KEY AUTOINCREMENT,"
                sqlStatement += "ExecDateTime    TEXT,"
                sqlStatement += "Forest          TEXT,"
                sqlStatement += "User            TEXT,"
                sqlStatement += "UserCredentials TEXT,"
                ' SQLite checks foreign keys only when enforcement is switched on for the
                ' connection. Without it, an IDAppUser with no matching user is accepted. The
                ' constraint is part of the schema either way.
                sqlStatement += "CONSTRAINT Inventory_AppUsers_Relationship FOREIGN KEY (IDAppUser) REFERENCES AppUsers (IDAppUser));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Inventory_IDInventory ON Inventory (IDInventory);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the forest table, one row per forest under an inventory run. It adds two indexes and
    ''' has no Inicialize call.
    ''' </summary>
    Public Sub CreateTForest()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='Forest';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "Forest" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS Forest ("
                ' IDInventory links each forest to its Inventory row. Deleting an Inventory row
                ' does not cascade here, because the foreign key declares no ON DELETE action.
                sqlStatement += "IDInventory           INTEGER NOT NULL,"
                sqlStatement += "IDForest              INTEGER NOT NULL CONSTRAINT PK_Forest PRIMARY KEY AUTOINCREMENT,"
                sqlStatement += "ForestName            TEXT,"
                sqlStatement += "ApplicationPartitions TEXT,"
                sqlStatement += "ForestMode            TEXT,"
                sqlStatement += "ForestModeLevel       INTEGER,"
                sqlStatement += "GlobalCatalogs        TEXT,"
                sqlStatement += "NamingRoleOwner       TEXT,"
                sqlStatement += "RootDomain            TEXT,"
                ' Multi-valued facts such as partitions, catalogs and sites are held as single
                ' TEXT values per forest, not as child tables.
                sqlStatement += "Schema                TEXT,"
                sqlStatement += "SchemaRoleOwner       TEXT,"
                sqlStatement += "Sites                 TEXT,"
                sqlStatement += "CONSTRAINT Inventory_Forest_Relationship FOREIGN KEY (IDInventory) REFERENCES Inventory (IDInventory));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Forest_IDForest ON Forest (IDForest);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Serves queries that list the forests of one inventory run, ordered or filtered
                ' by IDForest.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Forest_IDInventory_IDForest ON Forest (IDInventory,IDForest);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the domain table, one row per domain under a forest. It adds three indexes and has
    ''' no Inicialize call.
    ''' </summary>
    Public Sub CreateTDomain()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='Domain';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "Domain" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS Domain("
                sqlStatement += "IDForest                INTEGER NOT NULL,"
                sqlStatement += "IDDomain                INTEGER NOT NULL CONSTRAINT PK_Domain PRIMARY KEY AUTOINCREMENT,"
                sqlStatement += "DomainName              TEXT,"
                sqlStatement += "DomainMode              TEXT,"
                sqlStatement += "DomainModeLevel         INTEGER,"
                sqlStatement += "Forest                  TEXT,"
                sqlStatement += "InfrastructureRoleOwner TEXT,"
                sqlStatement += "ParentDomainName        TEXT,"
                ' ParentDomainID is a plain integer with no foreign key. Any link to a parent
                ' domain row is kept only by the code that fills it, while ParentDomainName holds
                ' the name as text.
                sqlStatement += "ParentDomainID          INTEGER,"
                sqlStatement += "PdcRoleOwner            TEXT,"
                sqlStatement += "RidRoleOwner            TEXT,"
                sqlStatement += "CONSTRAINT Forest_Domain_Relationship FOREIGN KEY (IDForest) REFERENCES Forest (IDForest));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Domain_IDDomain ON Domain (IDDomain);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Domain_IDForest_IDDomain ON Domain (IDForest,IDDomain);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Unlike most indexes in this module, this one is on the raw DomainName. Lookups
                ' within a forest must match the stored letter case exactly to find a row through
                ' it.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_Domain_IDForest_DomainName ON Domain (IDForest,DomainName);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the domain controller table, one row per controller under a domain. It adds two
    ''' indexes and has no Inicialize call.
    ''' </summary>
    Public Sub CreateTDomainController()
        Dim sqlStatement As String
        Dim sqlDBDataReader As SqliteDataReader
        Dim sqlCommand As SqliteCommand
        Dim TableExists As Boolean = False
        Try
            sqlCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='DomainController';", sqlDBConnection)
            sqlDBDataReader = sqlCommand.ExecuteReader
            Do While sqlDBDataReader.Read
                If sqlDBDataReader.GetString(0) = "DomainController" Then TableExists = True
            Loop
            If TableExists = False Then
                sqlStatement = "CREATE TABLE IF NOT EXISTS DomainController("
                sqlStatement += "IDDomain                   INTEGER NOT NULL,"
                sqlStatement += "IDDomainController         INTEGER NOT NULL CONSTRAINT PK_DomainController PRIMARY KEY AUTOINCREMENT,"
                sqlStatement += "Name                       TEXT,"
                sqlStatement += "Domain                     TEXT,"
                sqlStatement += "Forest                     TEXT,"
                sqlStatement += "IPAddress                  TEXT,"
                sqlStatement += "OSVersion                  TEXT,"
                sqlStatement += "CurrentTime                TEXT,"
                sqlStatement += "InboundConnections         TEXT,"
                sqlStatement += "OutboundConnections        TEXT,"
                sqlStatement += "Partitions                 TEXT,"
                sqlStatement += "Roles                      TEXT,"
                sqlStatement += "SiteName                   TEXT,"
                ' The update sequence number is stored as TEXT, so comparisons between rows are
                ' string comparisons. For example, '100000' is less than '99999'. Numeric checks
                ' need a CAST.
                sqlStatement += "HighestCommittedUsn        TEXT,"
                ' The global catalog flag is TEXT, not Boolean, so filters must match the exact
                ' text the writer stores.
                sqlStatement += "IsGlobalCatalog            TEXT,"
                sqlStatement += "ComputerObjectName         TEXT,"
                sqlStatement += "ServerObjectName           TEXT,"
                sqlStatement += "SiteObjectName             TEXT,"
                sqlStatement += "CONSTRAINT Domain_DC_Relationship FOREIGN KEY (IDDomain) REFERENCES Domain (IDDomain));"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_DomainController_IDDomainController ON DomainController (IDDomainController);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
                ' Serves queries that fetch the controllers of one domain, keyed by IDDomain and
                ' then IDDomainController.
                sqlStatement = "CREATE INDEX IF NOT EXISTS idx_DomainController_IDDomain_IDDomainController ON DomainController (IDDomain,IDDomainController);"
                sqlCommand = New SqliteCommand(sqlStatement, sqlDBConnection)
                sqlCommand.ExecuteNonQuery()
            End If
            sqlDBDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' ADAttributeDesc starts empty: its rows come from the schema of each inventoried forest,
    ''' through UpdateTADAttributeDesc.
    ''' </summary>
    Public Sub InicializeTADAttributeDesc()
    End Sub
End Module
