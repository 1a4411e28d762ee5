Imports System.IO
Imports Microsoft.Data.Sqlite

''' <summary>
''' xUnit tests of the program's SQLite start-up, seeding, login, licence and risk-band logic. Each
''' test except the risk-band one first calls StartWithNewDatabase, which returns the folder it
''' used.
''' </summary>
Public Class DatabaseAndLicenceTests

    <Fact>
    Public Sub FirstStartCreatesEncryptedSeededDatabase()
        Dim strFolder As String = StartWithNewDatabase()

        Assert.True(File.Exists(strDBPath))
        For Each strTable As String In {"ErrorLog", "ADClassDesc", "ADAttributeDesc", "WellKnownSIDs", "KnownSPNs", "OSVersions", "ClassAttributeRiskLevel", "AppUsers", "Inventory", "Forest", "Domain", "DomainController", "SchemaClass", "ADObject", "AttributeName", "AttributeValue", "ADObjectAttribute"}
            ' sqlite_master lists each table once by name, so a count of 1 proves the seed created
            ' that table.
            Assert.Equal(1L, QueryScalar("SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name='" & strTable & "';"))
        Next
        Assert.True(CLng(QueryScalar("SELECT COUNT(*) FROM ADClassDesc;")) > 0)
        Assert.True(CLng(QueryScalar("SELECT COUNT(*) FROM WellKnownSIDs;")) > 0)
        Assert.Equal("Admin", QueryScalar("SELECT AppUserName FROM AppUsers;"))
        Assert.Equal(0L, QueryScalar("SELECT COUNT(*) FROM ErrorLog;"))
        sqlDBConnection.Close()

        ' Another key cannot read the file.
        Dim sqlBuilder As New SqliteConnectionStringBuilder With {.DataSource = strDBPath, .Password = "another key", .Pooling = False}
        ' Pooling is off, so Open really opens the file with this password instead of reusing a
        ' pooled connection. A wrong key makes SQLite report that the file is not a database.
        Dim sqlOther As New SqliteConnection(sqlBuilder.ToString())
        Dim exFailure = Assert.Throws(Of SqliteException)(Sub() sqlOther.Open())
        Assert.Contains("not a database", exFailure.Message)

        ' The same key opens it again at the next start.
        OpenApplicationData(strFolder)
        Assert.Equal("Admin", QueryScalar("SELECT AppUserName FROM AppUsers;"))
    End Sub

    <Fact>
    Public Sub FailedSeedEndsItsTransactionAndLaterWorkIsKept()
        Dim strFolder As String = StartWithNewDatabase()
        ' Seeded once more, the Admin row breaks the unique user name inside the seed's transaction.
        InicializeTAppUsers()
        ' The failure is written to ErrorLog rather than thrown, so the test goes on and reads the
        ' log for the UNIQUE constraint message.
        Assert.Contains("UNIQUE", ErrorLogText())
        ' A login right after the failed seed must still work and keep its password change. That
        ' change is checked after the restart below.
        Assert.Equal({"Password Change"}, LogIn("Secret1!", "Secret1!"))
        ' The program ends: its connection closes for good.
        sqlDBConnection.Close()
        ' Clearing the pools makes the next open read the file afresh, so only work that was
        ' committed is seen.
        SqliteConnection.ClearAllPools()

        OpenApplicationData(strFolder)
        ' No messages means the password changed before the restart was kept.
        Assert.Empty(LogIn("Secret1!"))
    End Sub

    <Fact>
    Public Sub OperatingModeIsTrialWithoutLicenceAndFreeWithARefusedOne()
        Dim strFolder As String = StartWithNewDatabase()
        Dim strPreviousDirectory As String = Directory.GetCurrentDirectory()
        ' The licence is written to license.lic in the current directory, which is process-wide;
        ' hence the restore in Finally.
        Directory.SetCurrentDirectory(strFolder)
        Try
            ' With no licence file, the mode is 1 and the copy counts as unlicensed.
            Assert.Equal(1, GetApplicationOperatingMode())
            Assert.False(clLicenseInformation.boolCopyIsLicensed)

            ' A well-formed licence whose signature does not verify. The copy counts as licensed
            ' and its fields are read, but it is invalid and the mode falls to intAppMode_FREE.
            File.WriteAllText("license.lic", "<License><Type>Standard</Type><Expiration>2099-01-01T00:00:00Z</Expiration><AdditionalAttributes><Attribute name=""CustomerName"">Tester</Attribute></AdditionalAttributes><Signature>AAAA</Signature></License>")
            Assert.Equal(intAppMode_FREE, GetApplicationOperatingMode())
            Assert.True(clLicenseInformation.boolCopyIsLicensed)
            Assert.False(clLicenseInformation.boolLicenseIsValid)
            Assert.Equal("Tester", clLicenseInformation.strCustomerName)
            Assert.Contains("InvalidSignature", clLicenseInformation.strInvalidLicenseReason)

            ' A malformed Standard file must not lift the Trial limit either.
            File.WriteAllText("license.lic", "<License><Type>Standard</Type><Expiration>x</Expiration></License>")
            Assert.Equal(intAppMode_FREE, GetApplicationOperatingMode())
            File.WriteAllText("license.lic", "<License><Type>Standard</Type><AdditionalAttributes><Attribute>x</Attribute></AdditionalAttributes></License>")
            Assert.Equal(intAppMode_FREE, GetApplicationOperatingMode())
        Finally
            Directory.SetCurrentDirectory(strPreviousDirectory)
        End Try
    End Sub

    <Fact>
    Public Sub RiskLevelBandsFollowTheMean()
        ' 100 occurrences over 10 periods: mean 10.
        Assert.Equal("01", GetRiskLevel(100, 10, 2))
        Assert.Equal("02", GetRiskLevel(100, 10, 5))
        Assert.Equal("03", GetRiskLevel(100, 10, 10))
        ' 20, twice the mean of 10, still falls in band 04; 21, just above it, gives 05.
        Assert.Equal("04", GetRiskLevel(100, 10, 20))
        Assert.Equal("05", GetRiskLevel(100, 10, 21))
        ' No periods: the default band.
        Assert.Equal("03", GetRiskLevel(0, 0, 0))
    End Sub

End Class
