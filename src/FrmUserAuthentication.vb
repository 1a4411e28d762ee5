Imports Microsoft.Data.Sqlite
Public Class FrmUserAuthentication

    ''' <summary>
    ''' Placeholder texts shown in gray while a box is empty. All comparisons against them
    ''' upper-case both sides, so typing a placeholder in any case, such as "password...", counts
    ''' the same as leaving the box empty.
    ''' </summary>
    Private strInitialUserNameText As String = "Username..."
    Private strInitialPasswordText As String = "Password..."
    Private strInitialNewPasswordText As String = "New Password..."
    Private strInitialConfirmPasswordText As String = "Confirm Password..."
    ''' <summary>
    ''' Holds "Authentication", "FirstLogin" or "PasswordChange". Load sets it,
    ''' CmdBtnChangePassword_Click changes it, and SavePassword and the KeyDown handlers branch on
    ''' it, so the strings must match exactly.
    ''' </summary>
    Private strFormAuthenticationMode As String = "Authentication"

    ''' <summary>
    ''' The user name is fixed and hidden, so only one account is ever looked up. Whether a password
    ''' is stored decides between the normal sign-in layout and the first-login layout.
    ''' </summary>
    Private Sub FrmUserAuthentication_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            TxtbUserName.Visible = False
            TxtbUserName.Text = "Admin"
            IconPictureBox3.Visible = False
            TxtbNewPassword.Visible = False
            IconPictureBox4.Visible = False
            TxtbConfirmPassword.Visible = False

            TxtbPassword.Text = strInitialPasswordText
            TxtbPassword.ForeColor = Color.DarkGray

            TxtbNewPassword.Text = strInitialNewPasswordText
            TxtbNewPassword.ForeColor = Color.DarkGray

            TxtbConfirmPassword.Text = strInitialConfirmPasswordText
            TxtbConfirmPassword.ForeColor = Color.DarkGray

            ' clCurrentAppUser is not declared in this class. It is replaced here and later
            ' updated on success, and it carries the result out of the form. An empty stored
            ' password means no password has been set yet.
            clCurrentAppUser = GetUserData(TxtbUserName.Text)
            If clCurrentAppUser.AppUserPassword.Length = 0 Then
                strFormAuthenticationMode = "FirstLogin"
                FirstTimeLogin()
            Else
                CmdBtnEnter.Enabled = True

                CmdBtnChangePassword.Visible = True
                CmdBtnChangePassword.Enabled = True

                CmdBtnSavePassword.Visible = False
                CmdBtnSavePassword.Enabled = False

                strFormAuthenticationMode = "Authentication"
                TxtbPassword.Focus()
            End If
        Catch ex As Exception
            ' Every handler in this form logs the exception under its own method name and does not
            ' rethrow, so a failure leaves the form open in its current state.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbUserName_Enter(sender As Object, e As System.EventArgs) Handles TxtbUserName.Enter
        Try

            ' Runs on focus: clears a placeholder or blank text so the user types into an empty
            ' box. Whitespace-only text is treated as blank because of the Trim.
            If TxtbUserName.Text.Trim().ToUpper = strInitialUserNameText.ToUpper Or TxtbUserName.Text.Trim().Length = 0 Then
                TxtbUserName.Text = ""
                TxtbUserName.ForeColor = Color.FromArgb(6, 12, 21)
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbUserName_Leave(sender As Object, e As System.EventArgs) Handles TxtbUserName.Leave
        Try
            ' The mirror of the Enter handler: on leaving, blank text or text that only repeats
            ' the placeholder is reset to the gray placeholder.
            If TxtbUserName.Text.Trim().ToUpper = strInitialUserNameText.ToUpper Or TxtbUserName.Text.Trim().Length = 0 Then
                TxtbUserName.Text = strInitialUserNameText
                TxtbUserName.ForeColor = Color.DarkGray
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbPassword_Enter(sender As Object, e As System.EventArgs) Handles TxtbPassword.Enter
        Try

            If TxtbPassword.Text.Trim().ToUpper = strInitialPasswordText.ToUpper Or TxtbPassword.Text.Trim().Length = 0 Then
                TxtbPassword.Text = ""
                TxtbPassword.ForeColor = Color.FromArgb(6, 12, 21)
                ' Masking is switched on only once the placeholder is gone, so the placeholder
                ' stays readable while typed text is hidden.
                TxtbPassword.UseSystemPasswordChar = True
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbPassword_Leave(sender As Object, e As System.EventArgs) Handles TxtbPassword.Leave
        Try
            If TxtbPassword.Text.Trim().ToUpper = strInitialPasswordText.ToUpper Or TxtbPassword.Text.Trim().Length = 0 Then
                TxtbPassword.Text = strInitialPasswordText
                TxtbPassword.ForeColor = Color.DarkGray
                ' Masking is turned off again so the restored placeholder is shown as plain text.
                TxtbPassword.UseSystemPasswordChar = False
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbNewPassword_Enter(sender As Object, e As System.EventArgs) Handles TxtbNewPassword.Enter
        Try

            ' Same placeholder pattern as the password box, applied to the new-password box.
            If TxtbNewPassword.Text.Trim().ToUpper = strInitialNewPasswordText.ToUpper Or TxtbNewPassword.Text.Trim().Length = 0 Then
                TxtbNewPassword.Text = ""
                TxtbNewPassword.ForeColor = Color.FromArgb(6, 12, 21)
                TxtbNewPassword.UseSystemPasswordChar = True
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbNewPassword_Leave(sender As Object, e As System.EventArgs) Handles TxtbNewPassword.Leave
        Try
            If TxtbNewPassword.Text.Trim().ToUpper = strInitialNewPasswordText.ToUpper Or TxtbNewPassword.Text.Trim().Length = 0 Then
                TxtbNewPassword.Text = strInitialNewPasswordText
                TxtbNewPassword.ForeColor = Color.DarkGray
                TxtbNewPassword.UseSystemPasswordChar = False
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbConfirmPassword_Enter(sender As Object, e As System.EventArgs) Handles TxtbConfirmPassword.Enter
        Try

            ' Same placeholder pattern again, for the confirmation box.
            If TxtbConfirmPassword.Text.Trim().ToUpper = strInitialConfirmPasswordText.ToUpper Or TxtbConfirmPassword.Text.Trim().Length = 0 Then
                TxtbConfirmPassword.Text = ""
                TxtbConfirmPassword.ForeColor = Color.FromArgb(6, 12, 21)
                TxtbConfirmPassword.UseSystemPasswordChar = True
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbConfirmPassword_Leave(sender As Object, e As System.EventArgs) Handles TxtbConfirmPassword.Leave
        Try
            If TxtbConfirmPassword.Text.Trim().ToUpper = strInitialConfirmPasswordText.ToUpper Or TxtbConfirmPassword.Text.Trim().Length = 0 Then
                TxtbConfirmPassword.Text = strInitialConfirmPasswordText
                TxtbConfirmPassword.ForeColor = Color.DarkGray
                TxtbConfirmPassword.UseSystemPasswordChar = False
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub CmdBtnEnter_Click(sender As System.Object, e As System.EventArgs) Handles CmdBtnEnter.Click
        Try
            ' The click handler and the Enter key both use CmdBtnEnter_Press, so both ways of
            ' submitting follow the same checks.
            CmdBtnEnter_Press()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub CmdBtnEnter_Press()
        Try

            ' A placeholder or blank in either box is rejected before any comparison. The message
            ' matches the one for a wrong password, so the user cannot tell which check failed.
            If TxtbUserName.Text.Trim().ToUpper = strInitialUserNameText.ToUpper Or TxtbUserName.Text.Trim().Length = 0 Or TxtbPassword.Text.Trim().ToUpper = strInitialPasswordText.ToUpper Or TxtbPassword.Text.Trim().Length = 0 Then
                MessageBox.Show("Invalid Password!", "Unsuccessful Authentication", MessageBoxButtons.OK, MessageBoxIcon.Error)
                TxtbPassword.Focus()
            Else

                ' The name is compared case-insensitively. The trimmed password goes to
                ' IsAppUserPassword, which handles both hashed and plain stored forms.
                If TxtbUserName.Text.Trim.ToUpper = clCurrentAppUser.AppUserName.Trim.ToUpper And IsAppUserPassword(TxtbPassword.Text.Trim, clCurrentAppUser.AppUserPassword) Then
                    clCurrentAppUser.AppUserLoggedIn = True
                    ' Success is only recorded on clCurrentAppUser before the form closes. Closing
                    ' through CmdBtnExit leaves AppUserLoggedIn as GetUserData set it.
                    Me.Close()
                Else
                    MessageBox.Show("Invalid Password!", "Unsuccessful Authentication", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbPassword.Focus()
                End If

            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub CmdBtnExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdBtnExit.Click
        Try
            Me.Close()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Loads one user by name and returns a new ClassAppUser. If no row matches or the query fails,
    ''' the object comes back in its constructed state, or partly filled if the failure happened
    ''' part way through a row.
    ''' </summary>
    Private Function GetUserData(strUserName As String) As PublicVariables.ClassAppUser
        Dim clLocalAppUser As New PublicVariables.ClassAppUser
        Dim strSQL As String = ""
        Dim sqlCommander As SqliteCommand = Nothing
        Dim sqlDataReader As SqliteDataReader = Nothing
        Try
            strSQL = "SELECT IDAppUser,AppUserName,AppUserPassword,AppUserFirstName,AppUserlastName,AppUserEmail,AppUserIsAdmin,AppUserEnabled,AppUserRegistrationDate "

            strSQL = strSQL + "FROM AppUsers "

            ' The column and the parameter are both upper-cased, so the lookup ignores case:
            ' "admin" and "Admin" find the same row.
            strSQL = strSQL + "WHERE UPPER(AppUserName) = @AppUserName "

            strSQL = strSQL + ";"

            sqlCommander = New SqliteCommand(strSQL, sqlDBConnection)
            sqlCommander.Parameters.AddWithValue("@AppUserName", strUserName.Trim.ToUpper)
            sqlDataReader = sqlCommander.ExecuteReader()
            ' Each row read overwrites the same object, so if several names match, the last row
            ' returned wins.
            While sqlDataReader.Read
                clLocalAppUser.IDAppUser = sqlDataReader.GetInt32(0)
                clLocalAppUser.AppUserName = sqlDataReader.GetString(1)
                clLocalAppUser.AppUserPassword = sqlDataReader.GetString(2)
                clLocalAppUser.AppUserFirstName = sqlDataReader.GetString(3)
                clLocalAppUser.AppUserlastName = sqlDataReader.GetString(4)
                clLocalAppUser.AppUserEmail = sqlDataReader.GetString(5)
                ' The flags are stored as text. Only "true" in any case and with any surrounding
                ' spaces gives True; anything else gives False.
                clLocalAppUser.AppUserIsAdmin = If(sqlDataReader.GetString(6).Trim.ToUpper = "TRUE", True, False)
                clLocalAppUser.AppUserEnabled = If(sqlDataReader.GetString(7).Trim.ToUpper = "TRUE", True, False)
                ' A registration date that IsDate cannot parse is replaced by the current time
                ' instead of failing the load.
                clLocalAppUser.AppUserRegistrationDate = If(IsDate(sqlDataReader.GetString(8)), Convert.ToDateTime(sqlDataReader.GetString(8)), Now)
                clLocalAppUser.AppUserLoggedIn = False
            End While
            sqlDataReader.Close()
            ' Clearing the reference stops the Finally block from closing the reader a second
            ' time. On an exception the reader is still set, so Finally closes it.
            sqlDataReader = Nothing
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        Finally
            If sqlDataReader IsNot Nothing Then sqlDataReader.Close()
            If sqlCommander IsNot Nothing Then sqlCommander.Dispose()
        End Try
        Return clLocalAppUser
    End Function

    ''' <summary>
    ''' The Where clause uses the ID already held in the object, so the update touches at most the
    ''' row GetUserData loaded.
    ''' </summary>
    Private Sub ChangeAppUserPasswordInBD(clLocalCurrentAppUser As PublicVariables.ClassAppUser, strNewPassword As String)
        Try
            Dim strSQL As String
            Dim sqlDBCommand As SqliteCommand

            strSQL = "Update AppUsers "

            strSQL = strSQL + "Set AppUserPassword = @AppUserPassword "

            strSQL = strSQL + "Where IDAppUser = " & clLocalCurrentAppUser.IDAppUser

            strSQL = strSQL + ";"

            sqlDBCommand = New SqliteCommand(strSQL, sqlDBConnection)
            Dim bytSalt(15) As Byte
            ' A fresh 16-byte random salt is made on every change, so saving the same password
            ' twice gives two different stored strings.
            System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(bytSalt)
            sqlDBCommand.Parameters.AddWithValue("@AppUserPassword", HashAppUserPassword(strNewPassword, bytSalt))

            Dim intValue2 As Long = sqlDBCommand.ExecuteNonQuery()

        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
            ' Unlike the other handlers, this rethrows. SavePassword then skips updating the
            ' in-memory user and closing the form, and its own Catch logs the error a second time.
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' The stored form of a password: "PBKDF2:" then the salt and the PBKDF2 (SHA-256) hash of the
    ''' password with it, both in Base64.
    ''' </summary>
    Private Function HashAppUserPassword(strPassword As String, bytSalt As Byte()) As String
        ' With 100000 iterations and a 32-byte key, a 16-byte salt becomes 24 Base64 characters
        ' and the key 44. A stored value is therefore 7 + 24 + 1 + 44 = 76 characters long.
        Using pbkdf2Hash As New System.Security.Cryptography.Rfc2898DeriveBytes(strPassword, bytSalt, 100000, System.Security.Cryptography.HashAlgorithmName.SHA256)
            Return "PBKDF2:" & Convert.ToBase64String(bytSalt) & ":" & Convert.ToBase64String(pbkdf2Hash.GetBytes(32))
        End Using
    End Function

    ''' <summary>
    ''' Checks a password against its stored form. A password stored before it was hashed is
    ''' compared as it stands.
    ''' </summary>
    Private Function IsAppUserPassword(strPassword As String, strStoredPassword As String) As Boolean
        If Not strStoredPassword.StartsWith("PBKDF2:") Then Return String.Equals(strPassword, strStoredPassword)
        ' Base64 never contains a colon, so splitting on ":" gives the prefix, the salt and the
        ' hash, and index 1 is the salt. The password is hashed again with that salt, and the
        ' whole rebuilt string must equal the stored one exactly, case included.
        Return String.Equals(HashAppUserPassword(strPassword, Convert.FromBase64String(strStoredPassword.Split(":"c)(1))), strStoredPassword)
    End Function

    ''' <summary>
    ''' With no password stored yet, the current-password box is disabled, and only the new and
    ''' confirmation boxes are used. Because it is disabled, its KeyDown handler cannot fire in this
    ''' mode.
    ''' </summary>
    Private Sub FirstTimeLogin()
        Try
            IconPictureBox2.Enabled = False
            TxtbPassword.Enabled = False

            IconPictureBox3.Visible = True
            TxtbNewPassword.Visible = True

            IconPictureBox4.Visible = True
            TxtbConfirmPassword.Visible = True

            CmdBtnEnter.Enabled = False

            CmdBtnChangePassword.Visible = False
            CmdBtnChangePassword.Enabled = False

            CmdBtnSavePassword.Visible = True
            CmdBtnSavePassword.Enabled = True
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub CmdBtnChangePassword_Click(sender As System.Object, e As System.EventArgs) Handles CmdBtnChangePassword.Click
        Try
            ' Setting the mode first makes SavePassword and the KeyDown handlers treat the next
            ' submission as a change instead of a sign-in. The current-password box stays enabled
            ' because the old password must be proved.
            strFormAuthenticationMode = "PasswordChange"

            IconPictureBox2.Enabled = True
            TxtbPassword.Enabled = True

            IconPictureBox3.Visible = True
            TxtbNewPassword.Visible = True

            IconPictureBox4.Visible = True
            TxtbConfirmPassword.Visible = True

            CmdBtnEnter.Enabled = False

            CmdBtnChangePassword.Visible = False
            CmdBtnChangePassword.Enabled = False

            CmdBtnSavePassword.Visible = True
            CmdBtnSavePassword.Enabled = True

            TxtbPassword.Focus()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub CmdBtnSavePassword_Click(sender As System.Object, e As System.EventArgs) Handles CmdBtnSavePassword.Click
        Try
            SavePassword()
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing in "Authentication" mode. The PasswordChange block always ends in Exit Sub or
    ''' Me.Close, and the mode does not change there, so the FirstLogin block is never reached in
    ''' the same call.
    ''' </summary>
    Private Sub SavePassword()
        Try
            If strFormAuthenticationMode = "PasswordChange" Then
                If TxtbPassword.Text.Trim().ToUpper = strInitialPasswordText.ToUpper Or TxtbPassword.Text.Trim().Length = 0 Then
                    MessageBox.Show("The Password cannot be a empty string!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbPassword.Focus()
                    Exit Sub
                End If

                ' VB converts False to 0 and True to -1 when comparing with an Integer, so this
                ' branch runs when the current password does not match.
                If 0 = IsAppUserPassword(TxtbPassword.Text.Trim, clCurrentAppUser.AppUserPassword) Then
                    MessageBox.Show("User invalid Password!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbPassword.Focus()
                    Exit Sub
                End If

                ' Here -1 stands for True: the new password is rejected when it matches the stored
                ' one, checked the same way as a sign-in.
                If -1 = IsAppUserPassword(TxtbNewPassword.Text.Trim, clCurrentAppUser.AppUserPassword) Then
                    MessageBox.Show("The new Password cannot be the same as the old one!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbNewPassword.Focus()
                    Exit Sub
                End If

                ' String.Equals is ordinal and case-sensitive, so "Abc" and "abc" count as
                ' different.
                If 0 = String.Equals(TxtbNewPassword.Text.Trim, TxtbConfirmPassword.Text.Trim) Then
                    MessageBox.Show("The Passwords entered are not equal!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbNewPassword.Focus()
                    Exit Sub
                End If

                ' The database gets the salted hash. If this throws, the lines below are skipped.
                ChangeAppUserPasswordInBD(clCurrentAppUser, TxtbNewPassword.Text.Trim)

                ' The in-memory copy holds the typed password, not the stored hash. Later checks
                ' in the same session therefore take the plain-text branch of IsAppUserPassword.
                clCurrentAppUser.AppUserPassword = TxtbNewPassword.Text.Trim
                clCurrentAppUser.AppUserLoggedIn = True

                ' Close runs before the success message here, while the FirstLogin branch shows
                ' the message first. Either way the message appears once and the form ends up
                ' closed.
                Me.Close()

                MessageBox.Show("Password successfully changed.", "Password Change", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            ' A first login needs no old password. Only non-empty input, a match between the two
            ' boxes and a successful save are needed before the form closes as logged in.
            If strFormAuthenticationMode = "FirstLogin" Then
                If TxtbNewPassword.Text.Trim().ToUpper = strInitialNewPasswordText.ToUpper Or TxtbPassword.Text.Trim().Length = 0 Then
                    MessageBox.Show("The Password cannot be a empty string!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbNewPassword.Focus()
                    Exit Sub
                End If

                ' Same ordinal, case-sensitive check as in the change branch: the two boxes must
                ' agree exactly after trimming.
                If 0 = String.Equals(TxtbNewPassword.Text.Trim, TxtbConfirmPassword.Text.Trim) Then
                    MessageBox.Show("The Passwords entered are not equal!", "Unsuccessful Password Change", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    TxtbNewPassword.Focus()
                    Exit Sub
                End If

                ' Same save path as a change. A failure here skips the in-memory update and leaves
                ' the form open.
                ChangeAppUserPasswordInBD(clCurrentAppUser, TxtbNewPassword.Text.Trim)

                clCurrentAppUser.AppUserPassword = TxtbNewPassword.Text.Trim
                clCurrentAppUser.AppUserLoggedIn = True

                MessageBox.Show("Password successfully changed.", "Password Change", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Me.Close()
            End If

        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbPassword_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtbPassword.KeyDown
        Try
            ' In sign-in mode Enter submits at once. In change mode it moves focus on to the
            ' new-password box, so Enter walks through the fields in order.
            If e.KeyCode = Keys.Enter Then
                If strFormAuthenticationMode = "Authentication" Then
                    CmdBtnEnter_Press()
                Else
                    TxtbNewPassword.Focus()
                End If
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to the confirmation box, so the last Enter there does the save.
    ''' </summary>
    Private Sub TxtbNewPassword_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtbNewPassword.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                TxtbConfirmPassword.Focus()
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

    Private Sub TxtbConfirmPassword_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TxtbConfirmPassword.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' The last box submits for the current mode. It is hidden in "Authentication"
                ' mode, so in practice this path leads to SavePassword.
                If strFormAuthenticationMode = "Authentication" Then
                    CmdBtnEnter_Press()
                Else
                    SavePassword()
                End If
            End If
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
