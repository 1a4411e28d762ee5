Module NetworkFunctions
    Public Function IsComputerConnectedToANetwork() As Boolean
        Dim blnRetorno As Boolean = False

        Try
            If My.Computer.Network.IsAvailable Then
                blnRetorno = True
            End If

        Catch ex As Exception
            ' Any exception is reported as no network.
            blnRetorno = False

        End Try

        Return blnRetorno

    End Function
    Public Function IsComputerConnectedToADomain() As Boolean
        Dim blnRetorno As Boolean = New Boolean
        Dim strName As String = ""

        Try
            ' Copies the last stored result before checking again so the previous state is kept;
            ' this function never sets boolComputerIsConnectedToADomain itself.
            boolComputerIsConnectedToADomainPreviousState = boolComputerIsConnectedToADomain

            'The next line is responsible for determine if the computer is connected to an AD domain (True if computer is conencted to a domain or False if computer domain or no network is available for the computer)
            strName = System.DirectoryServices.ActiveDirectory.Domain.GetComputerDomain().Name.Trim

            ' A domain name that is blank after trimming also counts as not joined.
            If strName.Length > 0 Then
                blnRetorno = True
            End If

        Catch ex As Exception
            blnRetorno = False

        End Try

        Return blnRetorno
    End Function
End Module
