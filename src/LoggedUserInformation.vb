' Reports the Windows account name that the current process runs under.
Imports System.Data.SqlClient
Imports System.Security.Principal

Module LoggedUserInformation

    Public Function GetLoggedUser() As String
        Dim strRetorno As String = ""

        Try
            strRetorno = System.Security.Principal.WindowsIdentity.GetCurrent().Name
        Catch ex As Exception
            ' Failures are logged and not rethrown, so callers receive the empty initial value
            ' instead.
            InsertRecords.InsertErrorLog(System.Reflection.MethodBase.GetCurrentMethod().Name, "Function", ex)
        End Try

        Return strRetorno

    End Function

End Module
