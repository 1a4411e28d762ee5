''' <summary>
''' Drives the login window and the main window through the program's module globals and its open
''' database connection, calling OpenApplicationData on the same folder to act as a restart before
''' each later login. The first login takes the save-password path: an untouched or unconfirmed
''' password is refused, an accepted one logs in and is not stored as typed; later starts
''' authenticate against what was saved, including a value written straight into AppUsers. Changing
''' the password needs the right old one and a different new one. The main window lists inventories
''' newest first and a forest choice sets the selected inventory globals; the domain check follows
''' AD_DC_DOMAIN.
''' </summary>
Public Class StartAndMainWindowTests

    <Fact>
    Public Sub FirstLoginSetsThePasswordAndLaterLoginsCheckIt()
        Dim strFolder As String = StartWithNewDatabase()

        ' Untouched new password: refused as empty; unequal confirmation: refused.
        Assert.Equal({"Unsuccessful Password Change"}, UseLoginWindow(Sub(frmLogin) frmLogin.CmdBtnSavePassword.PerformClick()))
        Assert.Equal({"Unsuccessful Password Change"}, LogIn("Secret1!", "Secret2!"))
        Assert.False(clCurrentAppUser.AppUserLoggedIn)
        Assert.Equal({"Password Change"}, LogIn("Secret1!", "Secret1!"))
        Assert.True(clCurrentAppUser.AppUserLoggedIn)
        ' The database keeps a salted hash, not the password.
        Assert.DoesNotContain("Secret1!", CStr(QueryScalar("SELECT AppUserPassword FROM AppUsers;")))

        ' The next start checks the saved password.
        OpenApplicationData(strFolder)
        Assert.Equal({"Unsuccessful Authentication"}, LogIn("wrong"))
        Assert.False(clCurrentAppUser.AppUserLoggedIn)
        Assert.Empty(LogIn("Secret1!"))
        Assert.True(clCurrentAppUser.AppUserLoggedIn)

        ' A password saved before passwords were hashed is still checked as saved.
        Using sqlUpdate As New Microsoft.Data.Sqlite.SqliteCommand("UPDATE AppUsers SET AppUserPassword = @AppUserPassword;", sqlDBConnection)
            sqlUpdate.Parameters.AddWithValue("@AppUserPassword", "Plain1!")
            sqlUpdate.ExecuteNonQuery()
        End Using
        Assert.Empty(LogIn("Plain1!"))
    End Sub

    <Fact>
    Public Sub ChangePasswordChecksTheOldOneAndReplacesIt()
        Dim strFolder As String = StartWithNewDatabase()
        LogIn("Secret1!", "Secret1!")
        OpenApplicationData(strFolder)
        Dim ChangePassword = Function(strOld As String, strNew As String) UseLoginWindow(
            Sub(frmLogin)
                frmLogin.CmdBtnChangePassword.PerformClick()
                frmLogin.TxtbPassword.Text = strOld
                frmLogin.TxtbNewPassword.Text = strNew
                frmLogin.TxtbConfirmPassword.Text = strNew
                frmLogin.CmdBtnSavePassword.PerformClick()
            End Sub)

        Assert.Equal({"Unsuccessful Password Change"}, ChangePassword("wrong", "Secret2!"))
        Assert.Equal({"Unsuccessful Password Change"}, ChangePassword("Secret1!", "Secret1!"))
        Assert.Equal({"Password Change"}, ChangePassword("Secret1!", "Secret2!"))

        OpenApplicationData(strFolder)
        Assert.Equal({"Unsuccessful Authentication"}, LogIn("Secret1!"))
        Assert.Empty(LogIn("Secret2!"))
    End Sub

    <Fact>
    Public Sub MainWindowListsTheInventoriesAndSelectsOne()
        StartWithNewDatabase()
        LogIn("Secret1!", "Secret1!")
        InsertInventoryRecord("forest-a.test", "tester", "")
        Dim lngIDForestA As Long = GetIDInventory()
        InsertInventoryRecord("forest-b.test", "tester", "")

        ' A new main window, as at start: its Load lists the inventories.
        MainWindow().Close()
        Dim frmMainWindow As FrmMain = MainWindow()
        frmMainWindow.Show()
        Try
            Assert.Equal({"forest-b.test", "forest-a.test"}, frmMainWindow.CbInventoryForests.Items.Cast(Of String))
            ' The last inventory is selected at start.
            Assert.Equal("forest-b.test", frmMainWindow.CbInventoryForests.SelectedItem)
            Assert.Equal(GetIDInventory(), lngIDInventory)

            frmMainWindow.CbInventoryForests.SelectedItem = "forest-a.test"
            Assert.Equal(1, frmMainWindow.CBInventoryDatesByForest.Items.Count)
            Assert.Equal(lngIDForestA, lngIDInventory)
            Assert.Equal("forest-a.test", strSelectedInventoryDomain)
            Assert.Equal(frmMainWindow.CBInventoryDatesByForest.SelectedItem, strSelectedInventoryDate)
        Finally
            frmMainWindow.Close()
        End Try
    End Sub

    <Fact>
    Public Sub TheComputerIsInTheDomainThatTheSettingNames()
        Dim strDomain As String = Environment.GetEnvironmentVariable("AD_DC_DOMAIN")
        Assert.True(IsComputerConnectedToADomain())
        Environment.SetEnvironmentVariable("AD_DC_DOMAIN", Nothing)
        Try
            Assert.False(IsComputerConnectedToADomain())
        Finally
            Environment.SetEnvironmentVariable("AD_DC_DOMAIN", strDomain)
        End Try
    End Sub

End Class
