''' <summary>
''' Opens and configures SQLite connections, and runs maintenance and transaction statements against
''' the shared connection in PublicVariables.sqlDBConnection, which the procedures expect to be open
''' already. Transactions run in this order: ActivateBDBeginTRansaction, then the work, then
''' ExecuteBDCommitTRansactionAndCheckPoint or ExecuteBDRollBackTRansaction. Every failure goes to
''' InsertErrorLog. Only the two opening functions and a failed commit rethrow.
''' </summary>
Module ConnectAndManage

    ''' <summary>
    ''' Opens the file at strDBPath, or creates it through ReadWriteCreate, and returns the
    ''' connection already open; the caller owns it. ConnectDB repeats these steps and differs only
    ''' in the error-log label.
    ''' </summary>
    Public Function CreateSQLiteDBFile(ByVal strDBPath As String, ByVal strK As String) As Microsoft.Data.Sqlite.SqliteConnection
        Dim _sqliteDBConnectionReturn As Microsoft.Data.Sqlite.SqliteConnection = Nothing
        Try
            Dim _connectionString As String
            ' DefaultTimeout is the command timeout in seconds, which leaves room for long
            ' statements such as integrity checks.
            Dim _connectionBuilder As New Microsoft.Data.Sqlite.SqliteConnectionStringBuilder With {
                .DataSource = strDBPath,
                .Password = strK,
                .Mode = Microsoft.Data.Sqlite.SqliteOpenMode.ReadWriteCreate,
                .Cache = Microsoft.Data.Sqlite.SqliteCacheMode.Shared,
                .Pooling = True,
                .DefaultTimeout = 500
            }
            _connectionString = _connectionBuilder.ToString()

            _sqliteDBConnectionReturn = New Microsoft.Data.Sqlite.SqliteConnection(_connectionString)
            _sqliteDBConnectionReturn.Open()

            ' Optional: Enable useful settings
            Dim pragmaCmd As Microsoft.Data.Sqlite.SqliteCommand = _sqliteDBConnectionReturn.CreateCommand()
            pragmaCmd.CommandText = "PRAGMA journal_mode = 'wal';" ' WAL mode for performance
            pragmaCmd.ExecuteNonQuery()
            ' A positive cache_size counts pages: with 4096-byte pages, 10000 pages is about 41 MB
            ' per connection.
            pragmaCmd.CommandText = "PRAGMA cache_size = 10000;" ' Increase cache size
            pragmaCmd.ExecuteNonQuery()
            pragmaCmd.CommandText = "PRAGMA page_size = 4096;" ' Optimize page size
            pragmaCmd.ExecuteNonQuery()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
            _sqliteDBConnectionReturn?.Dispose()
            Throw
        End Try
        Return _sqliteDBConnectionReturn
    End Function

    Public Function ConnectDB(ByVal strDBPath As String, ByVal strK As String) As Microsoft.Data.Sqlite.SqliteConnection
        Dim _sqliteDBConnectionReturn As Microsoft.Data.Sqlite.SqliteConnection = Nothing

        Try
            Dim _connectionString As String
            Dim _connectionBuilder As New Microsoft.Data.Sqlite.SqliteConnectionStringBuilder With {
                .DataSource = strDBPath,
                .Password = strK,
                .Mode = Microsoft.Data.Sqlite.SqliteOpenMode.ReadWriteCreate,
                .Cache = Microsoft.Data.Sqlite.SqliteCacheMode.Shared,
                .Pooling = True,
                .DefaultTimeout = 500
            }
            _connectionString = _connectionBuilder.ToString()

            _sqliteDBConnectionReturn = New Microsoft.Data.Sqlite.SqliteConnection(_connectionString)
            _sqliteDBConnectionReturn.Open()

            ' Optional: Enable useful settings
            Dim pragmaCmd As Microsoft.Data.Sqlite.SqliteCommand = _sqliteDBConnectionReturn.CreateCommand()
            pragmaCmd.CommandText = "PRAGMA journal_mode = 'wal';" ' WAL mode for performance
            pragmaCmd.ExecuteNonQuery()
            pragmaCmd.CommandText = "PRAGMA cache_size = 10000;" ' Increase cache size
            pragmaCmd.ExecuteNonQuery()
            pragmaCmd.CommandText = "PRAGMA page_size = 4096;" ' Optimize page size
            pragmaCmd.ExecuteNonQuery()

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Function", ex)
            _sqliteDBConnectionReturn?.Dispose()
            Throw
        End Try
        Return _sqliteDBConnectionReturn
    End Function

    Public Sub CheckDBIntegrity()
        Dim _sqlcCommQueryText As String
        Dim _sqlqQuery As Microsoft.Data.Sqlite.SqliteDataReader
        Dim _strCheckResult As String = ""
        Try
            _sqlcCommQueryText = "PRAGMA integrity_check;"
            Using _sqlCheckCmd As New Microsoft.Data.Sqlite.SqliteCommand(_sqlcCommQueryText, PublicVariables.sqlDBConnection)
                _sqlqQuery = _sqlCheckCmd.ExecuteReader()
                ' A healthy database returns one row reading ok, while damage returns one row per
                ' problem, so the first row decides the outcome.
                Do While _sqlqQuery.Read()
                    _strCheckResult = _sqlqQuery.GetString(0)
                    Exit Do
                Loop
                _sqlqQuery.Close()
            End Using

            ' Case and surrounding spaces are ignored; if no row came back, the result stays empty
            ' and the warning still shows.
            If _strCheckResult.Trim.ToUpper <> "OK" Then
                System.Windows.Forms.MessageBox.Show(FrmMain, "Database Integrity Check Failed!")
            End If

        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' If BEGIN fails, the error is swallowed, so the following statements run in autocommit mode
    ''' without the caller knowing.
    ''' </summary>
    Public Sub ActivateBDBeginTRansaction()
        Try
            Dim _sqlCmd As New Microsoft.Data.Sqlite.SqliteCommand("BEGIN TRANSACTION;", PublicVariables.sqlDBConnection)
            _sqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    Public Sub ExecuteBDCommitTRansactionAndCheckPoint()
        Dim _blnCommitted As Boolean = False
        Try
            Dim _sqlCmd As New Microsoft.Data.Sqlite.SqliteCommand("COMMIT;", PublicVariables.sqlDBConnection)
            _sqlCmd.ExecuteNonQuery()
            _blnCommitted = True

            Dim _sqlCmdCheck As New Microsoft.Data.Sqlite.SqliteCommand("PRAGMA wal_checkpoint;", PublicVariables.sqlDBConnection)
            _sqlCmdCheck.ExecuteNonQuery()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
            ' A failed commit is rethrown so the caller learns that nothing was saved. A failure
            ' in the checkpoint alone is only logged, since the commit already stands.
            If Not _blnCommitted Then Throw
        End Try
    End Sub

    ''' <summary>
    ''' If no transaction is open, SQLite raises an error, which is logged and swallowed here.
    ''' </summary>
    Public Sub ExecuteBDRollBackTRansaction()
        Try
            Dim _sqlCmd As New Microsoft.Data.Sqlite.SqliteCommand("ROLLBACK TRANSACTION;", PublicVariables.sqlDBConnection)
            _sqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Refreshes the statistics that SQLite's query planner uses to choose indexes.
    ''' </summary>
    Public Sub ActivateBDAnalize()
        Try
            Dim _sqlCmd As New Microsoft.Data.Sqlite.SqliteCommand("ANALYZE;", PublicVariables.sqlDBConnection)
            _sqlCmd.ExecuteNonQuery()
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod.Name, "Procedure", ex)
        End Try
    End Sub

End Module
