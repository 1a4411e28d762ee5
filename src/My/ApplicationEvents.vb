Imports System.IO
Imports Microsoft.VisualBasic.ApplicationServices

Namespace My
    ' Startup: opens the database and reads the licence mode, then asks for the login. The main
    ' window opens only after a successful login.
    Partial Friend Class MyApplication
        Private Sub MyApplication_Startup(sender As Object, e As StartupEventArgs) Handles Me.Startup
            OpenApplicationData(System.Windows.Forms.Application.StartupPath)
            FrmUserAuthentication.ShowDialog()
            e.Cancel = Not clCurrentAppUser.AppUserLoggedIn
        End Sub
    End Class
End Namespace

Public Module ApplicationStart
    ''' <summary>
    ''' Sets the program's paths, opens (or creates) the encrypted database there, creates and
    ''' seeds its tables, and reads the licence mode.
    ''' </summary>
    Public Sub OpenApplicationData(ByVal strApplicationPath As String)
        strAppPath = strApplicationPath
        strDBPath = Path.Combine(strAppPath, "ADSecurityAssessmentAndAudit.db")
        strReportPath = Path.Combine(strAppPath, "Reports")
        Directory.CreateDirectory(strReportPath)

        Dim strDBKey As String = ""
        For intPair As Integer = 1 To 11
            strDBKey &= GenerateDBKey(intPair)
        Next
        If File.Exists(strDBPath) Then
            sqlDBConnection = ConnectDB(strDBPath, strDBKey)
        Else
            sqlDBConnection = CreateSQLiteDBFile(strDBPath, strDBKey)
        End If
        CreateSQLiteDBTables()

        intApplicationOperatingMode = GetApplicationOperatingMode()
    End Sub
End Module
