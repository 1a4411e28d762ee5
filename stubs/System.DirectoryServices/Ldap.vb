' Stand-in for the Windows directory client (ADSI and wldap32 under System.DirectoryServices):
' connections, paged searches, the schema's attribute syntaxes and the typing of values, done
' over Novell.Directory.Ldap against the server the settings name.
' Settings (environment): AD_DC_SERVER is the host every domain or DC name connects to;
' AD_DC_DOMAIN is the DNS name of the domain this machine counts as joined to; AD_DC_USER and
' AD_DC_PASSWORD are the logged-on account, used when no credentials are given.
Imports System.Collections.Generic
Imports System.Text
Imports Novell.Directory.Ldap
Imports Novell.Directory.Ldap.Asn1

Namespace System.DirectoryServices

    ''' <summary>One bound connection, shared by every object that uses the same host and account.</summary>
    Friend Class DsConnection
        Public Host As String
        Public Conn As LdapConnection
        Public ReadOnly Lock As New Object
    End Class

    Friend Class AttributeSyntax
        Public Name As String
        Public Syntax As String
    End Class

    Friend Module Ds
        Private Const PagedResultsOid As String = "1.2.840.113556.1.4.319"
        Private Const SdFlagsOid As String = "1.2.840.113556.1.4.801"
        Private ReadOnly Pool As New Dictionary(Of String, DsConnection)
        Private ReadOnly Schemas As New Dictionary(Of String, Dictionary(Of String, AttributeSyntax))
        Private ReadOnly SidNames As New Dictionary(Of String, String)

        Friend Function Setting(name As String) As String
            Dim value As String = Environment.GetEnvironmentVariable(name)
            If value Is Nothing Then Return "" Else Return value.Trim
        End Function

        ''' <summary>Connects (or reuses a connection) for a domain or DC name; no name means the
        ''' domain this machine is joined to. No user means the logged-on account.</summary>
        Friend Function Connect(serverName As String, user As String, password As String) As DsConnection
            Dim host As String = Setting("AD_DC_SERVER")
            If host = "" Then host = If(String.IsNullOrEmpty(serverName), Setting("AD_DC_DOMAIN"), serverName)
            If host = "" Then Throw New DirectoryServicesCOMException("The specified domain either does not exist or could not be contacted.", &H8007054B, Nothing)
            If String.IsNullOrEmpty(user) Then
                user = Setting("AD_DC_USER")
                password = Setting("AD_DC_PASSWORD")
            End If
            Dim key As String = host & "|" & user & "|" & password
            SyncLock Pool
                Dim found As DsConnection = Nothing
                If Pool.TryGetValue(key, found) AndAlso found.Conn.Connected Then Return found
                Dim c As New DsConnection With {.Host = host, .Conn = New LdapConnection()}
                Try
                    c.Conn.Connect(host, 389)
                    ' This is a simple LDAP bind on port 389, whereas the real client, asked for
                    ' AuthenticationTypes.Secure, authenticates through Negotiate.
                    c.Conn.Bind(3, BindName(user, serverName), If(password, ""))
                Catch ex As LdapException
                    Throw ComError(ex)
                End Try
                Pool(key) = c
                Return c
            End SyncLock
        End Function

        ''' <summary>A simple bind takes "DOMAIN\user", "user@domain" or a DN; a bare name becomes
        ''' user@domain.</summary>
        Private Function BindName(user As String, serverName As String) As String
            If String.IsNullOrEmpty(user) OrElse user.Contains("@") OrElse user.Contains("\") OrElse user.Contains("=") Then Return If(user, "")
            Dim domain As String = Setting("AD_DC_DOMAIN")
            If domain = "" Then domain = If(serverName, "")
            If domain = "" Then Return user
            Return user & "@" & domain
        End Function

        Friend Function ComError(ex As LdapException) As DirectoryServicesCOMException
            Select Case ex.ResultCode
                Case LdapException.INVALID_CREDENTIALS
                    Return New DirectoryServicesCOMException("The user name or password is incorrect.", &H8007052E, ex)
                Case LdapException.NO_SUCH_OBJECT
                    Return New DirectoryServicesCOMException("There is no such object on the server.", &H80072030, ex)
                Case LdapException.CONNECT_ERROR, LdapException.SERVER_DOWN
                    Return New DirectoryServicesCOMException("The server is not operational.", &H8007203A, ex)
                Case Else
                    Return New DirectoryServicesCOMException(ex.Message & " " & ex.LdapErrorMessage, &H80072020, ex)
            End Select
        End Function

        ''' <summary>Runs one search and returns every entry, pageSize entries a page (no paging
        ''' when 0); referrals are not followed. With sd the security descriptor comes without its
        ''' SACL, as ADSI asks for it.</summary>
        Friend Function Search(c As DsConnection, baseDn As String, scope As Integer, filter As String, attrs As String(), pageSize As Integer, Optional sd As Boolean = False) As List(Of LdapEntry)
            Dim entries As New List(Of LdapEntry)
            Dim cookie As SByte() = New SByte() {}
            Try
                SyncLock c.Lock
                    Do
                        ' Referrals are never chased here, whereas the real DirectorySearcher
                        ' chases external referrals by default.
                        Dim cons As New LdapSearchConstraints With {.MaxResults = 0, .BatchSize = 0, .ReferralFollowing = False}
                        Dim controls As New List(Of LdapControl)
                        If pageSize > 0 Then controls.Add(New LdapControl(PagedResultsOid, False, Encode(New Asn1Integer(pageSize), New Asn1OctetString(cookie))))
                        If sd Then controls.Add(New LdapControl(SdFlagsOid, False, Encode(New Asn1Integer(7))))
                        If controls.Count > 0 Then cons.setControls(controls.ToArray)
                        Dim results As LdapSearchResults = c.Conn.Search(baseDn, scope, filter, attrs, False, cons)
                        While results.hasMore()
                            Try
                                entries.Add(results.next())
                            Catch ex As LdapReferralException
                            End Try
                        End While
                        cookie = Nothing
                        If pageSize > 0 AndAlso results.ResponseControls IsNot Nothing Then
                            For Each control As LdapControl In results.ResponseControls
                                If control.ID = PagedResultsOid Then
                                    Dim value As Asn1Sequence = DirectCast(New LBERDecoder().decode(control.getValue()), Asn1Sequence)
                                    cookie = DirectCast(value.get_Renamed(1), Asn1OctetString).byteValue()
                                End If
                            Next
                        End If
                    Loop While cookie IsNot Nothing AndAlso cookie.Length > 0
                End SyncLock
            Catch ex As LdapReferralException
                ' The base lies outside this server's naming contexts: nothing found here.
            Catch ex As LdapException
                If ex.ResultCode = LdapException.CONNECT_ERROR OrElse ex.ResultCode = LdapException.SERVER_DOWN Then Drop(c)
                Throw ComError(ex)
            End Try
            Return entries
        End Function

        Private Sub Drop(c As DsConnection)
            SyncLock Pool
                For Each key As String In New List(Of String)(Pool.Keys)
                    If Pool(key) Is c Then Pool.Remove(key)
                Next
            End SyncLock
        End Sub

        Private Function Encode(ParamArray items As Asn1Object()) As SByte()
            Dim sequence As New Asn1Sequence()
            For Each item As Asn1Object In items
                sequence.add(item)
            Next
            Return sequence.getEncoding(New LBEREncoder())
        End Function

        ''' <summary>Reads one object (base scope); Nothing when it does not exist.</summary>
        Friend Function Read(c As DsConnection, dn As String, ParamArray attrs As String()) As LdapEntry
            Dim entries As List(Of LdapEntry) = Search(c, dn, LdapConnection.SCOPE_BASE, "(objectClass=*)", attrs, 0)
            If entries.Count = 0 Then Return Nothing Else Return entries(0)
        End Function

        Friend Function RootDse(c As DsConnection) As LdapEntry
            Return Read(c, "", "*")
        End Function

        ' ***************************************************************************************
        ' Raw values
        ' ***************************************************************************************
        Friend Function Bytes(raw As SByte()) As Byte()
            Dim result(raw.Length - 1) As Byte
            Buffer.BlockCopy(raw, 0, result, 0, raw.Length)
            Return result
        End Function

        Friend Function AsText(raw As SByte()) As String
            Return Encoding.UTF8.GetString(Bytes(raw))
        End Function

        ''' <summary>The first value of an attribute as text, "" when absent.</summary>
        Friend Function FirstValue(entry As LdapEntry, name As String) As String
            Dim attr As LdapAttribute = If(entry Is Nothing, Nothing, entry.getAttribute(name))
            If attr Is Nothing OrElse attr.size() = 0 Then Return ""
            Return AsText(attr.ByteValueArray(0))
        End Function

        Friend Function AllValues(entry As LdapEntry, name As String) As List(Of String)
            Dim result As New List(Of String)
            Dim attr As LdapAttribute = If(entry Is Nothing, Nothing, entry.getAttribute(name))
            If attr IsNot Nothing Then
                For Each raw As SByte() In attr.ByteValueArray
                    result.Add(AsText(raw))
                Next
            End If
            Return result
        End Function

        Friend Function ParseTime(value As String) As DateTime
            Dim formats As String() = {"yyyyMMddHHmmss.0Z", "yyyyMMddHHmmss.fZ", "yyyyMMddHHmmssZ", "yyMMddHHmmssZ"}
            Return DateTime.ParseExact(value, formats, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.AssumeUniversal Or Globalization.DateTimeStyles.AdjustToUniversal)
        End Function

        ' ***************************************************************************************
        ' Distinguished names
        ' ***************************************************************************************
        ''' <summary>Index of the comma that ends the first RDN (escaped commas skipped), or -1.</summary>
        Private Function RdnEnd(dn As String) As Integer
            Dim i As Integer = 0
            While i < dn.Length
                If dn(i) = "\"c Then
                    i += 1
                ElseIf dn(i) = ","c Then
                    Return i
                End If
                i += 1
            End While
            Return -1
        End Function

        Friend Function FirstRdn(dn As String) As String
            Dim i As Integer = RdnEnd(dn)
            Return If(i < 0, dn, dn.Substring(0, i))
        End Function

        Friend Function ParentDn(dn As String) As String
            Dim i As Integer = RdnEnd(dn)
            Return If(i < 0, "", dn.Substring(i + 1))
        End Function

        Friend Function RdnValue(dn As String) As String
            Dim rdn As String = FirstRdn(dn)
            Return rdn.Substring(rdn.IndexOf("="c) + 1)
        End Function

        ''' <summary>DC=corp,DC=example,DC=test gives corp.example.test.</summary>
        Friend Function DnsName(dn As String) As String
            Dim parts As New List(Of String)
            Dim rest As String = dn
            While rest <> ""
                If FirstRdn(rest).StartsWith("DC=", StringComparison.OrdinalIgnoreCase) Then parts.Add(RdnValue(rest))
                rest = ParentDn(rest)
            End While
            Return String.Join(".", parts)
        End Function

        ' ***************************************************************************************
        ' Schema and typed values
        ' ***************************************************************************************
        ''' <summary>lDAPDisplayName → syntax of every attribute in the server's schema, read once
        ''' per server.</summary>
        Friend Function Schema(c As DsConnection) As Dictionary(Of String, AttributeSyntax)
            SyncLock Schemas
                Dim found As Dictionary(Of String, AttributeSyntax) = Nothing
                If Schemas.TryGetValue(c.Host, found) Then Return found
            End SyncLock
            Dim result As New Dictionary(Of String, AttributeSyntax)(StringComparer.OrdinalIgnoreCase)
            Dim schemaDn As String = FirstValue(RootDse(c), "schemaNamingContext")
            For Each e As LdapEntry In Search(c, schemaDn, LdapConnection.SCOPE_ONE, "(objectClass=attributeSchema)", {"lDAPDisplayName", "attributeSyntax"}, 1000)
                Dim name As String = FirstValue(e, "lDAPDisplayName")
                If name <> "" Then result(name) = New AttributeSyntax With {.Name = name, .Syntax = FirstValue(e, "attributeSyntax")}
            Next
            SyncLock Schemas
                Schemas(c.Host) = result
            End SyncLock
            Return result
        End Function

        ''' <summary>Turns one raw value into the type ADSI gives for its syntax. A DirectoryEntry
        ''' gets large integers, security descriptors and DN-binary values as objects; a search
        ''' result gets them as Long, Byte() and String, as DirectorySearcher does.</summary>
        Friend Function Typed(c As DsConnection, syntax As AttributeSyntax, raw As SByte(), forSearch As Boolean) As Object
            If syntax Is Nothing Then Return AsText(raw)
            Select Case syntax.Syntax
                Case "2.5.5.10", "2.5.5.17"
                    Return Bytes(raw)
                Case "2.5.5.15"
                    If forSearch Then Return Bytes(raw)
                    Return New SecurityDescriptor(Bytes(raw), c)
                Case "2.5.5.9"
                    Return CInt(Signed32(Long.Parse(AsText(raw))))
                Case "2.5.5.8"
                    Return AsText(raw).Equals("TRUE", StringComparison.OrdinalIgnoreCase)
                Case "2.5.5.11"
                    Return ParseTime(AsText(raw))
                Case "2.5.5.16"
                    If forSearch Then Return Long.Parse(AsText(raw))
                    Return New LargeInteger(Long.Parse(AsText(raw)))
                Case "2.5.5.7"
                    Dim s As String = AsText(raw)
                    If forSearch OrElse Not s.StartsWith("B:") Then Return s
                    Return New DnWithBinary(s)
                Case Else
                    Return AsText(raw)
            End Select
        End Function

        Friend Function Signed32(value As Long) As Long
            Return If(value > Integer.MaxValue, value - 4294967296L, value)
        End Function

        ' ***************************************************************************************
        ' Account names of SIDs
        ' ***************************************************************************************
        ''' <summary>The account name Windows shows for a SID: well-known names, DOMAIN\name or
        ''' BUILTIN\name found in the directory (when a connection is given), else the SID.</summary>
        Friend Function AccountName(sid As String, c As DsConnection) As String
            ' Only these well-known SIDs get fixed names here; Windows' own lookup names others
            ' too, such as the other NT AUTHORITY accounts.
            Select Case sid
                Case "S-1-1-0" : Return "Everyone"
                Case "S-1-3-0" : Return "CREATOR OWNER"
                Case "S-1-3-1" : Return "CREATOR GROUP"
                Case "S-1-5-7" : Return "NT AUTHORITY\ANONYMOUS LOGON"
                Case "S-1-5-9" : Return "NT AUTHORITY\ENTERPRISE DOMAIN CONTROLLERS"
                Case "S-1-5-10" : Return "NT AUTHORITY\SELF"
                Case "S-1-5-11" : Return "NT AUTHORITY\Authenticated Users"
                Case "S-1-5-18" : Return "NT AUTHORITY\SYSTEM"
            End Select
            If c Is Nothing OrElse Not (sid.StartsWith("S-1-5-21-") OrElse sid.StartsWith("S-1-5-32-")) Then Return sid
            Dim key As String = c.Host & "|" & sid
            SyncLock SidNames
                Dim found As String = Nothing
                If SidNames.TryGetValue(key, found) Then Return found
            End SyncLock
            Dim name As String = sid
            Try
                Dim root As LdapEntry = RootDse(c)
                Dim domainDn As String = FirstValue(root, "defaultNamingContext")
                Dim binary(Security.Principal.SecurityIdentifier.MaxBinaryLength - 1) As Byte
                Dim sidObject As New Security.Principal.SecurityIdentifier(sid)
                sidObject.GetBinaryForm(binary, 0)
                Dim filter As New StringBuilder("(objectSid=")
                For i As Integer = 0 To sidObject.BinaryLength - 1
                    filter.Append("\" & binary(i).ToString("x2"))
                Next
                filter.Append(")")
                Dim hits As List(Of LdapEntry) = Search(c, domainDn, LdapConnection.SCOPE_SUB, filter.ToString, {"sAMAccountName"}, 0)
                If hits.Count > 0 Then
                    Dim prefix As String = "BUILTIN"
                    If sid.StartsWith("S-1-5-21-") Then
                        Dim partitions As String = "CN=Partitions," & FirstValue(root, "configurationNamingContext")
                        prefix = FirstValue(Search(c, partitions, LdapConnection.SCOPE_ONE, "(&(objectClass=crossRef)(nCName=" & domainDn & "))", {"nETBIOSName"}, 0).FirstOrDefault, "nETBIOSName")
                    End If
                    name = prefix & "\" & FirstValue(hits(0), "sAMAccountName")
                End If
            Catch ex As DirectoryServicesCOMException
            End Try
            SyncLock SidNames
                SidNames(key) = name
            End SyncLock
            Return name
        End Function
    End Module

End Namespace
