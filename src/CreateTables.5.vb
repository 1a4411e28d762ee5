' Fills the KnownSPNs table of a SQLite database with a fixed set of reference rows, each pairing
' an SPN string (SPNName) with a short description of the software or service that uses it
' (Application). The one routine first looks in sqlite_master to see whether KnownSPNs exists on
' the module's shared connection sqlDBConnection. Only when it does, it runs a batch of INSERT
' statements between the helpers ActivateBDBeginTRansaction and
' ExecuteBDCommitTRansactionAndCheckPoint. The table is not created here, so whatever creates it
' must run first on the same connection. Any exception is passed to InsertErrorLog and is not
' rethrown.
Imports Microsoft.Data.Sqlite


Partial Module CreateTables
    ''' <summary>
    ''' Inserts the seed rows only when KnownSPNs already exists; if it is absent the method ends
    ''' without writing anything. It never checks whether the rows are already there, so a second
    ''' call on a filled table inserts the same 157 rows again, or fails on the first repeat if the
    ''' table forbids repeated values, which sends control to the rollback in the Catch block.
    ''' Failures are logged and swallowed, so the caller cannot tell from this call whether the rows
    ''' were written.
    ''' </summary>
    Public Sub InicializeTKnownSPNs()
        ' Used only for the schema lookup; the insert batch below uses a separate command
        ' variable.
        Dim sqlLiteDBCommand As SqliteCommand
        ' Holds the result of the sqlite_master query; it is closed explicitly before any insert
        ' runs.
        Dim sqlLiteDataReader As SqliteDataReader
        ' This flag has two jobs: it decides whether the inserts run, and it tells the Catch block
        ' whether a transaction may have been started. Starting at False means that a failure
        ' during the schema lookup does not trigger a rollback.
        Dim TableAlreadyExists As Boolean = False
        Try
            ' Checks the SQLite catalog for a table entry with this exact name. The '=' comparison
            ' is exact text, so the table must be recorded in sqlite_master under exactly this
            ' spelling and case to be found. The query uses no parameters because the name is a
            ' fixed literal.
            sqlLiteDBCommand = New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='KnownSPNs';", sqlDBConnection)
            ' sqlite_master keeps at most one table entry per name, so this reader returns either
            ' zero rows or one row.
            sqlLiteDataReader = sqlLiteDBCommand.ExecuteReader()
            ' On an empty result the loop body never runs and the flag stays False, which skips
            ' the whole insert branch.
            While sqlLiteDataReader.Read()
                ' Repeats the WHERE filter on the client side, so the flag becomes True only when
                ' the returned name matches this literal exactly.
                If sqlLiteDataReader.GetString(0) = "KnownSPNs" Then
                    TableAlreadyExists = True
                End If
            End While
            ' Closes the reader and then disposes its command, so the schema query's statement is
            ' finished before the write transaction starts instead of staying open across the
            ' batch.
            sqlLiteDataReader.Close()
            ' The same variable is not used again, so disposing the command here closes off the
            ' lookup phase.
            sqlLiteDBCommand.Dispose()
            ' Every write in this method sits inside this branch. When the table is missing,
            ' control goes straight to clearing the reader reference and the method ends.
            If TableAlreadyExists = True Then
                ' Opens the transaction that groups all inserts below. SQLite runs in autocommit
                ' mode outside an explicit transaction, so without this call each INSERT would be
                ' committed separately, and a failure partway through would leave a partial set of
                ' rows. Here the commit at the end or the rollback in Catch decides the fate of
                ' the whole batch.
                ActivateBDBeginTRansaction()
                ' The column names are written in single quotes, and SQLite accepts them as
                ' identifiers here. This first row keeps the braces around its key as part of the
                ' stored text, and its description is an empty string rather than NULL, so readers
                ' of the table get "" for rows with no description.
                Dim IDBCreateTableCMD As New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('{14E52635-0A95-4a5c-BDB1-E0D0C703B6C8}','');", sqlDBConnection)
                ' Each insert runs immediately on the shared connection and returns the
                ' affected-row count, which is discarded here; an error from any statement jumps
                ' to Catch and skips every later insert.
                IDBCreateTableCMD.ExecuteNonQuery()
                ' From here on the same variable is reassigned to a new command for each row, and
                ' the previous command object is simply replaced. Every row is a complete literal
                ' SQL string with no parameters, so the values are stored exactly as typed between
                ' the single quotes.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('{54094C05-F977-4987-BFC9-E8B90E088973}','Graphon');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('AcronisAgent','Acronis backup/data recovery software');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('AdtServer','Microsoft System Center Operations Manager (2007/2012) Management Server with ACS');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('afpserver','Apple Filing Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('AFServer','Pi AF Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The SPNName column holds free text, not just single tokens: this key contains
                ' spaces, and SQLite stores it as written. Anything that matches against it has to
                ' compare the whole string, spaces included.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Agent VProRecovery Norton Ghost 12.0','VProRecovery Norton Ghost 12.0');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('AgpmServer','Microsoft Advanced Group Policy Management (AGPM)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('aradminsvc','Quest Active Roles Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Backup Exec System Recovery Agent 6.x','Backup Exec System Recovery Agent 6.x');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('BICMS','SAP Business Objects');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' A question mark inside a quoted SQL string literal is plain text to SQLite, not
                ' a parameter placeholder, so the stored description ends with '?' exactly as
                ' written.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('BO3SSO','Business Objects?');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('BOCMS','SAP Business Objects');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('BOSSO','Business Objects');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CAXOsoftEngine','CA XOsoft Exchange Replication');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CAARCserveRHAEngine','CA ArcServe');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' Descriptions may be full sentences rather than short labels; SQLite text values
                ' have no fixed length, so long entries like this are stored as written.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CESREMOTE','seems to be related to a Citrix VDI solution on VMWare. Many VDI workstations have this SPN.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CIFS','Common Internet File System');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ckp_pdp','Checkpoint Identity');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CmRcService','Microsoft System Center Configuration Manager (SCCM) Remote Control');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Cognos','IBM Cognos');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('CUSESSIONKEYSVR','Cisco Unity VOIP System');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('cvs','CVS Repository');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The key is a prefix followed by a hyphenated hexadecimal identifier, and it is
                ' stored as one literal string. Matching must use the full text, including the
                ' hyphens.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Dfsr-12F9A27C-BF97-4787-9364-D31B6C55EB04','Distributed File System Replication');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('DNS','Domain Name Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('DynamicsNAV','Microsoft Dynamics?');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This key and the next one share the same hexadecimal text, and the next one adds
                ' a suffix. An exact-equality lookup tells them apart, but a prefix or LIKE match
                ' on this row's key would also hit the next row.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('E3514235-4B06-11D1-AB04-00C04FC2DCD2','NTDS DC RPC Replication');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('E3514235-4B06-11D1-AB04-00C04FC2DCD2-ADAM','Microsoft ADAM Instance');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('exchangeAB','Exchange Address Book service (typically a Domain Controller supporting NSPI, which is usually all GCs)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The description contains a non-ASCII dash character inside the literal. It is
                ' not a quote, so it does not end the string; SQLite stores it as part of the
                ' text.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('exchangeMDB','RPC client access – Client Access Server role');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('exchangeRFR','Exchange Address Book service');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('EDVR','ExacqVision');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('fcsvr','Apple Final Cut Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('FIMService','Microsoft Forefront Identity Manager (FIM)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('FileRepService','WSFileRepService.exe ?');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ftp','File Transfer Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('flume','Clodera Flume');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('gateway','Hadoop Knox');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('GC','Domain Controller Global Catalog services');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This key and the next one differ only in letter case. Because SQLite compares
                ' text case-sensitively by default unless a column declares another collation,
                ' they go in as two separate rows with different descriptions, and a
                ' case-insensitive lookup would find both.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('hbase','Cloudera Hbase');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('HBase','Hadoop MasterServer');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('hdb','Hana DB');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('hdfs','Hadoop');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('hive','Hadoop Metastore');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' One of the longest descriptions in the batch. It is a single SQL literal with no
                ' embedded straight apostrophe, which is what keeps the statement valid; a
                ' straight apostrophe here would need to be doubled.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('host','The HOST service represents the host computer. The HOST SPN is used to access the host computer account whose long term key is used by the Kerberos protocol when it creates a service ticket.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This row and the row two statements below carry identical description text under
                ' different keys; the table maps many keys to one description freely.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('HTTP','SPN for http web services that support Kerberos authentication');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('httpfs','Hadoop HDFS over HTTP');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('https','SPN for http web services that support Kerberos authentication');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Hue','Hadoop Hue Interface');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The description uses a typographic apostrophe, not the straight single quote
                ' that SQL uses to delimit strings. That is why the literal is not cut short here,
                ' and the character is stored as is.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Hyper-V Replica Service','Microsoft Hyper-V’s Replica Service');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('iem','IBM BigFix');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('IMAP','Internet Message Access Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('IMAP4','Internet Message Access Protocol version 4');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('impala','Cloudera Impala');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ImDmsSvc','Worksite (Imanage) Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ipp','Internet Printing Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('iSCSITarget','iSCSI Configuration');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('jboss','RedHat Jboss');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('JournalNode Server','Hadoop JournalNode');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('kadmin','Kerberos');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This key and the next one again differ only in case, so they are stored as
                ' separate rows with different descriptions.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Kafka','Hadoop KafkaServer');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('kafka','Apache Kafka');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('kudu','Apache Kudu');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The underscore in this key is plain text in an INSERT. It would act as a
                ' single-character wildcard only if a later query compared against this column
                ' with LIKE.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('kafka_mirror_maker','Apache Kafka');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('krbsvr400','IBM OS/400');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ldap','LDAP service such as on a Domain Controller or ADAM instance.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('LiveState Recovery Agent 6.x','Symantec LiveState Recovery');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('magfs','Maginatics MagFS');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('mapred','Cloudera Map reduce');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('M-Files','M-Files?');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Microsoft Virtual Console Service','HyperV Host');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Microsoft Virtual System Migration Service','P2V Support (Hyper-V)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('mongod','MongoDB Enterprise');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('mongos','MongoDB Enterprise');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('mr2','Hadoop History Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSClusterVirtualServer','Windows Cluster Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSCRMAsyncService','Microsoft Dynamics 365');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSCRMSandboxService','Microsoft Dynamics 365');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This row and the next one use keys that differ by a dot and by case, yet share
                ' one description. Each spelling is its own row, so a lookup needs the exact form
                ' to find it.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSOLAPDisco.3','SQL Server Analysis Services');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('msolapdisco3','SQL Server Analysis Services');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSOLAPSvc','SQL Server Analysis Services');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSOLAPSvc.3','SQL Server Analysis Services');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSOMHSvc','Micrsoft SCOM 2012');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSOMSdkSvc','Micrsoft SCOM 2012');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSServerCluster','Windows Cluster Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSServerClusterMgmtAPI','This SPN is needed for cluster APIs to authenticate to the server by using Kerberos');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQL','Microsoft SQL Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The dollar sign is ordinary text inside a quoted SQL literal, so the key is
                ' stored with the '$' and the instance suffix intact. The same holds for the other
                ' '$' keys that follow.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQL$ADOBECONNECT','Microsoft SQL Server supporting Adobe Connect');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQL$BIZTALK','Microsoft SQL Server supporting Microsoft Biztalk Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQL$BUSINESSOBJECTS','Microsoft SQL Server supporting Business Objects');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQL$DB01NETIQ','Microsoft SQL Server supporting NetIQ');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('MSSQLSvc','Microsoft SQL Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('NAV2016','Microsoft Dynamics NAV');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('nfs','Network File System');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Norskale','Citrix Infrastructure');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('NPPolicyEvaluator','Quest Change Auditor');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' Parentheses inside the literal are plain text. This key and the next share a
                ' prefix and differ only in what sits between the parentheses, and the next one
                ' stores a literal asterisk.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('NPRepository4(DEFAULT)','Quest Change Auditor');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('NPRepository4(*)','Quest Change Auditor');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('NtFrs-88f5d2bd-b646-11d2-a6d3-00c04fc9b232','NT File Replication Service');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('oozie','Hadoop Oozie Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('OA60','OpenAccess');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('oracle','Oracle Kerberos auth');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('pcast','Apple Podcast Producer');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The ampersand is stored as an ordinary character, since nothing in SQLite gives
                ' it special meaning inside a string literal.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('PCNSCLNT','Automated Password Synchronization Solution (MIIS 2003 & FIM)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('PIServer','Pi AF Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('POP','Post Office Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('POP3','Post Office Protocol version 3');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('PVSSoap','Citrix Provisioning Services (7.1)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('postgres','Postgres database server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' Another long, sentence-style description, again kept to straight-quote-free text
                ' so that the single SQL literal stays intact.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('RestrictedKrbHost','The RestrictedKrbHost service class allows client applications to use Kerberos authentication when they do not have the identity of the service but have the server name. This does not provide client-to-service mutual authentication, but rather client-to-server computer authentication.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('RPC','Remote Procedure Call');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The angle brackets and their contents are stored literally in the description;
                ' this row and the next one share that same description text.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SAP','SAP/SAPService<SID>');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SAPService','SAP/SAPService<SID>');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SAS','SAS 9.3 Intelligence Platform');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SCVMM','Micrsoft System Center Virtual Machine Manager (SCVMM)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SQLAgent$DB01NETIQ','SQL service for NetIQ');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('secshd','IBM InfoSphere');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SeapineLicenseSvr','Helix ALM');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('sentry','Cloudera Enterprise 5.2.x');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('sip','Session Initiation Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SMTP','Simple Mail Transfer Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SMTPSVC','Simple Mail Transfer Protocol');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The description contains two spaces in a row, and they are kept exactly as typed
                ' because the value is inserted verbatim.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('SoftGrid','Microsoft Application Virtualization (App-V)  formerly SoftGrid');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('solr','Apache Solr');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('spark','Apache Spark Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The asterisks are stored as literal characters in SPNName. An INSERT does no
                ' pattern matching, so they act as wildcards only if some reader of the table
                ' treats them that way.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('*informatica*','Informatica');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Storm','Hadoop Nimbus server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('STS','VMWare SSO service');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('tapinego','Associated with routing applications such as Microsoft firewalls (ISA, TMG, etc)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('TERMSERV','Microsoft Remote Desktop Protocol Services, aka Terminal Services.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('TERMSRV','Microsoft Remote Desktop Protocol Services, aka Terminal Services.');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' The description is stored exactly as it appears in the literal, including how it
                ' ends.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('tnetdgines','Juniper Kerberos auth - Tnetd Is a daemon used for internal communication between different components Like Routing Engine And Packet Forwarding En');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VCSClusterVirtualServer','Microsoft Cluster Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VMMSvc','Micrsoft System Center Virtual Machine Manager (SCVMM)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('vmrc','Microsoft Virtual Server 2005');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('vnc','VNC Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('vpn','Virtual Private Network');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This row and the run that follows all store an empty string as the description,
                ' like the first row of the batch. Their keys contain spaces and differ only in
                ' their trailing numbers.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Backup Exec System Recovery Agent 7.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Backup Exec System Recovery Agent 8.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Backup Exec System Recovery Agent 8.5','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Backup Exec System Recovery Agent 9.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Norton Ghost Agent 12.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Norton Ghost Agent 14.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Norton Ghost Agent 15.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Symantec System Recovery Agent 10.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Symantec System Recovery Agent 11.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Symantec System Recovery Agent 11.1','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('VProRecovery Symantec System Recovery Agent 14.0','');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('vssrvc','Microsoft Virtual Server (2005)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('WSMAN','Windows Remote Management (based on WS-Management standard) service');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' Another typographic apostrophe inside the literal; like the earlier one, it is
                ' not the SQL string delimiter and is stored as text.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('xgrid','Apple’s distributed (grid) computing / Mac OS X 10.6 Server Admin');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('xmpp','Extensible Messaging and Presence Protocol (Jabber)');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This row and the next one use the identical key with different descriptions.
                ' Both are kept only if KnownSPNs accepts repeated SPNName values. If the table
                ' does not, the second insert throws, the Catch block rolls back, and no row from
                ' this call is kept.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('yarn','Hadoop NodeManager');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('yarn','Cloudera MapReduce');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('Zeppelin','Hadoop Zeppelin Server');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                ' This key and the next one differ only in letter case, so under SQLite's default
                ' case-sensitive comparison they are two separate rows with different
                ' descriptions.
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('ZooKeeper','Hadoop ZooKeeper');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()
                IDBCreateTableCMD = New SqliteCommand("INSERT INTO KnownSPNs ('SPNName','Application') VALUES ('zookeeper','Cloudera Zookeeper');", sqlDBConnection)
                IDBCreateTableCMD.ExecuteNonQuery()

                ' Reached only when every insert above has returned without an exception. The
                ' helper ends the transaction opened at the top of this branch, so from here on
                ' all 157 rows are written together.
                ExecuteBDCommitTRansactionAndCheckPoint()
            End If
            ' Runs on both paths, whether or not the table existed. It only drops the reference to
            ' the reader, which was already closed before the branch.
            sqlLiteDataReader = Nothing
        Catch ex As Exception
            ' The rollback is attempted only when the flag shows that the transaction branch was
            ' entered. An error raised by the schema lookup leaves the flag False, so no rollback
            ' is requested when no transaction was opened.
            If TableAlreadyExists Then ExecuteBDRollBackTRansaction()
            ' Records the failure under this method's own name, taken at run time through
            ' reflection, with the category text "Procedure". The exception is not rethrown, so
            ' the caller carries on as if the call had returned normally.
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub
End Module
