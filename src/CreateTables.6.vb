' Seeds the OSVersions table with a fixed list of operating-system releases, one row per release
' and build, each tagged 'Client' or 'Server'. The routine first asks sqlite_master whether the
' table is there. Only then does it run its inserts on the shared sqlDBConnection, between the
' module's begin-transaction and commit-and-checkpoint helpers, with the rollback helper on the
' error path. Nothing here creates the table, so it must already exist; when it is absent the
' routine returns having written nothing. Failures go to InsertErrorLog rather than to the caller.
Imports Microsoft.Data.Sqlite
Imports System.Reflection

Partial Module CreateTables
    ''' <summary>
    ''' Takes no input and returns nothing; its only effects are rows in OSVersions, the transaction
    ''' calls and an error-log entry on failure. Rows are appended on every call that finds the
    ''' table, because no existing row is looked up, compared or removed here, so the row count
    ''' grows with each call.
    ''' </summary>
    Public Sub InicializeTOSVersions()
        ' Declared outside the Try so the Finally block can still reach and close it if the
        ' existence check throws partway through reading.
        Dim sqlReader As SqliteDataReader = Nothing
        ' Stays False unless the catalog lookup returns the table. The Catch also reads it to
        ' decide whether to call the rollback helper, so it has to be set before the transaction
        ' starts.
        Dim bolTableExists As Boolean = False
        ' Everything from the catalog lookup to the commit shares one handler, so a failure at any
        ' step, including a closed or missing connection when ExecuteReader runs, lands in the
        ' same Catch.
        Try
            'Check if Table Exists
            Dim sqlCommand3 As New SqliteCommand("SELECT name FROM sqlite_master WHERE type='table' AND name='OSVersions';", sqlDBConnection)
            ' The WHERE clause limits the result to at most the one matching catalog row. An empty
            ' result leaves the flag False, and the whole insert block is then skipped without any
            ' error.
            sqlReader = sqlCommand3.ExecuteReader
            While sqlReader.Read()
                ' The name is compared again against the same literal the query filtered on, so
                ' any row returned sets the flag; GetString(0) reads the single selected column.
                If sqlReader.GetString(0) = "OSVersions" Then
                    bolTableExists = True
                End If
            End While
            ' The reader is closed and its command disposed before any insert runs, so no reader
            ' is left open on the shared connection while the transaction writes.
            sqlReader.Close()
            sqlCommand3.Dispose()
            ' Only with the table present are the transaction and the inserts started; otherwise
            ' control goes straight to clearing the reader variable and the method returns.
            If bolTableExists = True Then
                ' Every insert below runs between this call and
                ' ExecuteBDCommitTRansactionAndCheckPoint. If any insert throws, the commit is
                ' never reached and the Catch calls ExecuteBDRollBackTRansaction instead.
                ActivateBDBeginTRansaction()
                ' Each row gives seven text values in the listed column order: type, display name,
                ' release date as year-month-day text, combined version, version number, build
                ' number and end-of-support date. SQLite reads the single-quoted names in the
                ' column list as column identifiers. Here the build number is empty, so the
                ' combined version is just the version number with nothing in parentheses.
                Dim sqlCommand80 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 1.01','1985-11-20','1.01','1.01','','2001-12-31');", sqlDBConnection)
                sqlCommand80.ExecuteNonQuery()
                Dim sqlCommand81 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 1.02','1986-05-14','1.02','1.02','','2001-12-31');", sqlDBConnection)
                sqlCommand81.ExecuteNonQuery()
                Dim sqlCommand82 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 1.03','1986-08-21','1.03','1.03','','2001-12-31');", sqlDBConnection)
                sqlCommand82.ExecuteNonQuery()
                Dim sqlCommand83 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 1.04','1987-04-10','1.04','1.04','','2001-12-31');", sqlDBConnection)
                sqlCommand83.ExecuteNonQuery()
                Dim sqlCommand84 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 2.01','1987-12-09','2.01','2.01','','2001-12-31');", sqlDBConnection)
                sqlCommand84.ExecuteNonQuery()
                Dim sqlCommand85 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 2.03','1987-12-09','2.03','2.03','','2001-12-31');", sqlDBConnection)
                sqlCommand85.ExecuteNonQuery()
                Dim sqlCommand86 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 2.1','1988-05-27','2.10','2.10','','2001-12-31');", sqlDBConnection)
                sqlCommand86.ExecuteNonQuery()
                Dim sqlCommand87 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 2.11','1989-03-13','2.11','2.11','','2001-12-31');", sqlDBConnection)
                sqlCommand87.ExecuteNonQuery()
                Dim sqlCommand88 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.0','1990-05-22','3.00','3.00','','2001-12-31');", sqlDBConnection)
                sqlCommand88.ExecuteNonQuery()
                ' Worked example of how the three version columns relate: OSVersion '3.10 (103)'
                ' is OSVersionNumber '3.10' followed by OSBuildNumber '103' in parentheses. The
                ' next row keeps the same name and number with build '102', so the name alone does
                ' not identify a row.
                Dim sqlCommand89 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.1','1992-04-06','3.10 (103)','3.10','103','2001-12-31');", sqlDBConnection)
                sqlCommand89.ExecuteNonQuery()
                Dim sqlCommand90 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.1','1992-10-01','3.10 (102)','3.10','102','2001-12-31');", sqlDBConnection)
                sqlCommand90.ExecuteNonQuery()
                Dim sqlCommand91 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows NT 3.1','1993-07-27','3.1 (528)','3.1','528','2000-12-31');", sqlDBConnection)
                sqlCommand91.ExecuteNonQuery()
                Dim sqlCommand92 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.11','1993-11-08','3.11 (300)','3.11','300','2001-12-31');", sqlDBConnection)
                sqlCommand92.ExecuteNonQuery()
                Dim sqlCommand93 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.11 for Workgroups','1993-11-08','3.11 (300)','3.11','300','2001-12-31');", sqlDBConnection)
                sqlCommand93.ExecuteNonQuery()
                Dim sqlCommand94 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 3.2','1993-11-22','3.2 (153)','3.2','153','2001-12-31');", sqlDBConnection)
                sqlCommand94.ExecuteNonQuery()
                Dim sqlCommand95 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows NT 3.5','1994-09-21','3.5 (807)','3.5','807','2001-12-31');", sqlDBConnection)
                sqlCommand95.ExecuteNonQuery()
                Dim sqlCommand96 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows NT 3.51','1995-05-30','3.51 (1057)','3.51','1057','2001-12-31');", sqlDBConnection)
                sqlCommand96.ExecuteNonQuery()
                ' OSVersion and OSVersionNumber keep the exact text given, so '4.00' here and
                ' '4.0' on the next row are different strings, even though they are equal as
                ' numbers.
                Dim sqlCommand97 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 95','1995-08-24','4.00 (950)','4.00','950','2001-12-31');", sqlDBConnection)
                sqlCommand97.ExecuteNonQuery()
                Dim sqlCommand98 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows NT 4.0','1996-08-24','4.0 (1381)','4.0','1381','2004-06-30');", sqlDBConnection)
                sqlCommand98.ExecuteNonQuery()
                Dim sqlCommand99 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 98','1998-06-25','4.10 (1998)','4.10','1998','2006-07-11');", sqlDBConnection)
                sqlCommand99.ExecuteNonQuery()
                Dim sqlCommand100 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 98 Second Edition','1999-05-05','4.10 (2222)','4.10','2222','2006-07-11');", sqlDBConnection)
                sqlCommand100.ExecuteNonQuery()
                Dim sqlCommand101 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 2000','2000-02-17','5.0 (2195)','5.0','2195','2010-07-13');", sqlDBConnection)
                sqlCommand101.ExecuteNonQuery()
                ' Rows are not stored in version order: this '4.90' row follows a '5.0' row, so
                ' reading in insertion order differs from sorting by version number.
                Dim sqlCommand102 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows Me','2000-09-14','4.90 (3000)','4.90','3000','2006-07-11');", sqlDBConnection)
                sqlCommand102.ExecuteNonQuery()
                Dim sqlCommand103 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows XP','2001-10-25','5.1 (2600)','5.1','2600','2014-04-08');", sqlDBConnection)
                sqlCommand103.ExecuteNonQuery()
                Dim sqlCommand104 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows XP','2004-10-12','5.1 (2700)','5.1','2700','2014-04-08');", sqlDBConnection)
                sqlCommand104.ExecuteNonQuery()
                Dim sqlCommand105 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows XP','2005-10-14','5.1 (2710)','5.1','2710','2014-04-08');", sqlDBConnection)
                sqlCommand105.ExecuteNonQuery()
                ' Build numbers are not unique across the table either: build '3790' appears on
                ' this 'Client' row and again on two 'Server' rows further down. A lookup by build
                ' alone can therefore return several rows.
                Dim sqlCommand106 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows XP','2005-04-25','5.2 (3790)','5.2','3790','2014-04-08');", sqlDBConnection)
                sqlCommand106.ExecuteNonQuery()
                Dim sqlCommand107 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows Vista','2007-01-30','6.0 (6000)','6.0','6000','2017-04-11');", sqlDBConnection)
                sqlCommand107.ExecuteNonQuery()
                Dim sqlCommand108 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows Vista','2007-01-30','6.0 (6001)','6.0','6001','2017-04-11');", sqlDBConnection)
                sqlCommand108.ExecuteNonQuery()
                Dim sqlCommand109 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows Vista','2007-01-30','6.0 (6002)','6.0','6002','2017-04-11');", sqlDBConnection)
                sqlCommand109.ExecuteNonQuery()
                Dim sqlCommand110 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 7','2009-10-22','6.1 (7600)','6.1','7600','2020-01-14');", sqlDBConnection)
                sqlCommand110.ExecuteNonQuery()
                Dim sqlCommand111 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 7','2009-10-22','6.1 (7601)','6.1','7601','2020-01-14');", sqlDBConnection)
                sqlCommand111.ExecuteNonQuery()
                Dim sqlCommand112 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 8','2012-10-26','6.2 (9200)','6.2','9200','2016-01-12');", sqlDBConnection)
                sqlCommand112.ExecuteNonQuery()
                Dim sqlCommand113 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 8.1','2013-10-17','6.3 (9600)','6.3','9600','2023-01-10');", sqlDBConnection)
                sqlCommand113.ExecuteNonQuery()
                ' This is the last 'Client' row whose version number is dotted. The rows after it
                ' store a release label instead, for example '1511' with build '10586', which
                ' gives the combined value '1511 (10586)'.
                Dim sqlCommand114 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1507','2015-07-29','10.0 (10240)','10.0','10240','2025-10-14');", sqlDBConnection)
                sqlCommand114.ExecuteNonQuery()
                Dim sqlCommand115 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1511','2015-11-10','1511 (10586)','1511','10586','2025-10-14');", sqlDBConnection)
                sqlCommand115.ExecuteNonQuery()
                Dim sqlCommand116 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1607','2016-08-02','1607 (14393)','1607','14393','2025-10-14');", sqlDBConnection)
                sqlCommand116.ExecuteNonQuery()
                Dim sqlCommand117 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1703','2017-04-05','1703 (15063)','1703','15063','2025-10-14');", sqlDBConnection)
                sqlCommand117.ExecuteNonQuery()
                Dim sqlCommand118 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1709','2017-10-17','1709 (16299)','1709','16299','2025-10-14');", sqlDBConnection)
                sqlCommand118.ExecuteNonQuery()
                Dim sqlCommand119 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1803','2018-04-30','1803 (17134)','1803','17134','2025-10-14');", sqlDBConnection)
                sqlCommand119.ExecuteNonQuery()
                Dim sqlCommand120 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1809','2018-11-13','1809 (17763)','1809','17763','2025-10-14');", sqlDBConnection)
                sqlCommand120.ExecuteNonQuery()
                Dim sqlCommand121 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1903','2019-05-21','1903 (18362)','1903','18362','2025-10-14');", sqlDBConnection)
                sqlCommand121.ExecuteNonQuery()
                Dim sqlCommand122 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 1909','2019-11-12','1909 (18363)','1909','18363','2025-10-14');", sqlDBConnection)
                sqlCommand122.ExecuteNonQuery()
                Dim sqlCommand123 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 2004','2020-05-27','2004 (19041)','2004','19041','2025-10-14');", sqlDBConnection)
                sqlCommand123.ExecuteNonQuery()
                ' '20H2' contains letters, so OSVersionNumber cannot be treated as numeric for
                ' every row. Code comparing versions across rows has to compare text or use the
                ' build number.
                Dim sqlCommand124 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 20H2','2020-10-20','20H2 (19042)','20H2','19042','2025-10-14');", sqlDBConnection)
                sqlCommand124.ExecuteNonQuery()
                Dim sqlCommand125 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 21H1','2021-05-18','21H1 (19043)','21H1','19043','2025-10-14');", sqlDBConnection)
                sqlCommand125.ExecuteNonQuery()
                Dim sqlCommand126 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 21H2','2021-11-16','21H2 (19044)','21H2','19044','2025-10-14');", sqlDBConnection)
                sqlCommand126.ExecuteNonQuery()
                Dim sqlCommand127 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 11 version 21H2','2021-10-05','21H2 (22000)','21H2','22000','2023-10-10');", sqlDBConnection)
                sqlCommand127.ExecuteNonQuery()
                ' This row repeats every value of the previous one except OSEndOfSupport. The
                ' table therefore holds two rows for the same name and build, and a query for that
                ' build returns both.
                Dim sqlCommand128 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 11 version 21H2','2021-10-05','21H2 (22000)','21H2','22000','2024-10-08');", sqlDBConnection)
                sqlCommand128.ExecuteNonQuery()
                ' 'Server' rows start here. Some releases, such as the 3.1 entry with build '528',
                ' appear under both 'Client' and 'Server', so OSType is needed to choose between
                ' them.
                Dim sqlCommand129 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows NT 3.1','1993-07-27','3.1 (528)','3.1','528','2000-12-31');", sqlDBConnection)
                sqlCommand129.ExecuteNonQuery()
                Dim sqlCommand130 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows NT 3.5','1994-09-20','3.5 (807)','3.5','807','2001-12-31');", sqlDBConnection)
                sqlCommand130.ExecuteNonQuery()
                Dim sqlCommand131 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows NT 3.51','1995-05-29','3.51 (1057)','3.51','1057','2001-12-31');", sqlDBConnection)
                sqlCommand131.ExecuteNonQuery()
                Dim sqlCommand132 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows NT 4.0','1996-07-29','4.0 (1381)','4.0','1381','2004-12-31');", sqlDBConnection)
                sqlCommand132.ExecuteNonQuery()
                Dim sqlCommand133 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows 2000','2000-02-17','5.0 (2195)','5.0','2195','2010-07-13');", sqlDBConnection)
                sqlCommand133.ExecuteNonQuery()
                Dim sqlCommand134 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2003','2003-04-24','5.2 (3790)','5.2','3790','2015-07-14');", sqlDBConnection)
                sqlCommand134.ExecuteNonQuery()
                Dim sqlCommand135 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2003 R2','2005-12-06','5.2 (3790)','5.2','3790','2015-07-14');", sqlDBConnection)
                sqlCommand135.ExecuteNonQuery()
                Dim sqlCommand136 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2008 Standard','2008-02-27','6.0 (6001)','6.0','6001','2020-01-14');", sqlDBConnection)
                sqlCommand136.ExecuteNonQuery()
                ' Neighbouring rows for the same version use two OSName spellings, one with '
                ' Standard' appended. An exact match on OSName therefore finds only some of that
                ' release's builds.
                Dim sqlCommand137 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2008 Standard','2008-02-27','6.0 (6002)','6.0','6002','2020-01-14');", sqlDBConnection)
                sqlCommand137.ExecuteNonQuery()
                Dim sqlCommand138 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2008','2008-02-27','6.0 (6003)','6.0','6003','2020-01-14');", sqlDBConnection)
                sqlCommand138.ExecuteNonQuery()
                Dim sqlCommand139 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2008 R2','2009-10-22','6.1 (7600)','6.1','7600','2020-01-14');", sqlDBConnection)
                sqlCommand139.ExecuteNonQuery()
                Dim sqlCommand140 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2008 R2','2009-10-22','6.1 (7601)','6.1','7601','2020-01-14');", sqlDBConnection)
                sqlCommand140.ExecuteNonQuery()
                Dim sqlCommand141 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2012','2012-09-04','6.2 (9200)','6.2','9200','2023-10-10');", sqlDBConnection)
                sqlCommand141.ExecuteNonQuery()
                Dim sqlCommand142 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2012 R2','2013-10-17','6.3 (9600)','6.3','9600','2023-10-10');", sqlDBConnection)
                sqlCommand142.ExecuteNonQuery()
                Dim sqlCommand143 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2016','2016-10-12','1607 (14393)','1607','14393','2027-01-11');", sqlDBConnection)
                sqlCommand143.ExecuteNonQuery()
                Dim sqlCommand144 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 1709','1900-01-00','1709 (16299)','1709','16299','2019-04-09');", sqlDBConnection)
                sqlCommand144.ExecuteNonQuery()
                ' As with the earliest rows, the build column is empty and OSVersion holds only
                ' the label '1803'. In every row of this list, the parenthesised build appears in
                ' OSVersion only when OSBuildNumber is filled in.
                Dim sqlCommand145 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 1803','1900-01-00','1803','1803','','2019-11-12');", sqlDBConnection)
                sqlCommand145.ExecuteNonQuery()
                Dim sqlCommand146 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 1809','2018-11-13','1809','1809','','2019-11-12');", sqlDBConnection)
                sqlCommand146.ExecuteNonQuery()
                Dim sqlCommand147 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2019','2018-11-13','1809 (17763)','1809','17763','2029-01-09');", sqlDBConnection)
                sqlCommand147.ExecuteNonQuery()
                Dim sqlCommand148 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 1903','2019-05-21','1903 (18362)','1903','18362','2020-12-08');", sqlDBConnection)
                sqlCommand148.ExecuteNonQuery()
                Dim sqlCommand149 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 1909','2019-11-12','1909 (18363)','1909','18363','2021-05-11');", sqlDBConnection)
                sqlCommand149.ExecuteNonQuery()
                Dim sqlCommand150 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 2004','2020-06-26','2004 (19041)','2004','19041','2021-12-14');", sqlDBConnection)
                sqlCommand150.ExecuteNonQuery()
                Dim sqlCommand151 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server, version 20H2','2020-10-20','20H2 (19042)','20H2','19042','2022-08-09');", sqlDBConnection)
                sqlCommand151.ExecuteNonQuery()
                Dim sqlCommand152 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows Server 2022','2021-08-18','21H2 (20348)','21H2','20348','2031-10-14');", sqlDBConnection)
                sqlCommand152.ExecuteNonQuery()
                ' These rows pair version numbers with much smaller builds than the rows around
                ' them, for example '6.0' with '537'. Build numbers therefore do not rise in step
                ' with version numbers across the table.
                Dim sqlCommand153 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows MultiPoint Server 2010','2010-02-24','6.0 (537)','6.0','537','2020-07-14');", sqlDBConnection)
                sqlCommand153.ExecuteNonQuery()
                Dim sqlCommand154 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows MultiPoint Server 2011','2011-05-12','6.1 (1600)','6.1','1600','2021-07-13');", sqlDBConnection)
                sqlCommand154.ExecuteNonQuery()
                Dim sqlCommand155 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Server','Windows MultiPoint Server 2012','2012-10-30','6.2 (2506)','6.2','2506','2023-10-10');", sqlDBConnection)
                sqlCommand155.ExecuteNonQuery()
                ' These two 'Client' rows are inserted after all the 'Server' rows, so insertion
                ' order does not group rows by OSType. Readers that need grouped or ordered output
                ' must sort explicitly.
                Dim sqlCommand156 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 10 version 22H2','2022-10-18','22H2 (19045)','22H2','19045','2025-10-14');", sqlDBConnection)
                sqlCommand156.ExecuteNonQuery()
                Dim sqlCommand157 As New SqliteCommand("INSERT INTO OSVersions ('OSType','OSName','OSReleaseDate','OSVersion','OSVersionNumber','OSBuildNumber','OSEndOfSupport') VALUES ('Client','Windows 11 version 22H2','2022-09-20','22H2 (22621)','22H2','22621','2024-10-14');", sqlDBConnection)
                sqlCommand157.ExecuteNonQuery()
                ' Reached only when every insert above has succeeded; the commit and checkpoint
                ' run once for the whole batch, not once per row.
                ExecuteBDCommitTRansactionAndCheckPoint()
            End If
            ' Clearing the variable on the normal path means the Finally block skips its Close,
            ' because the reader was already closed above. When the table is absent, this is the
            ' only step taken after the check.
            sqlReader = Nothing
        Catch ex As Exception
            ' Errors are logged under this method's name and are not rethrown. The caller gets no
            ' sign that seeding failed and may go on with none of these rows.
            If bolTableExists Then ExecuteBDRollBackTRansaction()
            ' The rollback above depends on the flag, so a failure during the existence check,
            ' before any transaction begins, is logged with no rollback call. The method name is
            ' read by reflection at run time, so renaming this Sub changes the text recorded in
            ' the log.
            InsertErrorLog(MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        Finally
            ' Covers the path where ExecuteReader succeeded but reading or the name comparison
            ' threw before the explicit Close. On the normal path, and when the table is absent,
            ' the variable is already Nothing here.
            If sqlReader IsNot Nothing Then sqlReader.Close()
        End Try
    End Sub
End Module
