' Stand-in for the Windows directory client (System.DirectoryServices.DirectoryEntry over ADSI):
' an object of the directory named by an LDAP path, its properties typed as ADSI types them.
' Paths: LDAP://server/DN, LDAP://DN, LDAP://server (the domain's root), LDAP://RootDSE and
' LDAP://server/RootDSE. Every server name connects to the host AD_DC_SERVER names.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    ''' <summary>
    ''' Only Secure is defined here; the real enum also has None, Encryption, SecureSocketsLayer,
    ''' ReadonlyServer, FastBind, Signing, Sealing and others.
    ''' </summary>
    Public Enum AuthenticationTypes
        Secure = 1
    End Enum

    Public Class DirectoryServicesCOMException
        Inherits Runtime.InteropServices.COMException

        Public Sub New(message As String, errorCode As Integer, inner As Exception)
            MyBase.New(message, inner)
            HResult = errorCode
        End Sub
    End Class

    Public Class DirectoryEntry
        Inherits Component

        Private ReadOnly entryPath As String
        Private ReadOnly server As String       ' Nothing for a serverless path
        Private ReadOnly pathDn As String        ' "" for the domain's root
        Private ReadOnly isRootDse As Boolean
        Friend ReadOnly UserName As String
        Friend ReadOnly Password As String
        Private conn As DsConnection
        Private loaded As LdapEntry
        Private loadedProperties As PropertyCollection

        Public Sub New(path As String)
            Me.New(path, Nothing, Nothing, AuthenticationTypes.Secure)
        End Sub

        ''' <summary>
        ''' authenticationType is ignored here, because Connect always makes a simple bind whatever
        ''' is passed; the real class picks how to authenticate from it.
        ''' </summary>
        Public Sub New(path As String, username As String, password As String, authenticationType As AuthenticationTypes)
            entryPath = path
            Me.UserName = username
            Me.Password = password
            Dim rest As String = path
            If rest.StartsWith("LDAP://", StringComparison.OrdinalIgnoreCase) Then rest = rest.Substring(7)
            Dim slash As Integer = rest.IndexOf("/"c)
            If slash >= 0 AndAlso Not rest.Substring(0, slash).Contains("=") Then
                server = rest.Substring(0, slash)
                pathDn = rest.Substring(slash + 1)
            ElseIf rest.Contains("=") OrElse rest.Equals("RootDSE", StringComparison.OrdinalIgnoreCase) Then
                pathDn = rest
            Else
                server = rest
                pathDn = ""
            End If
            isRootDse = pathDn.Equals("RootDSE", StringComparison.OrdinalIgnoreCase)
        End Sub

        ''' <summary>The path of another object on the same server, as ADSI builds it.</summary>
        Friend Function PathOf(dn As String) As String
            Return "LDAP://" & If(server Is Nothing, "", server & "/") & dn
        End Function

        Friend Function Connection As DsConnection
            If conn Is Nothing Then conn = Ds.Connect(server, UserName, Password)
            Return conn
        End Function

        ''' <summary>The DN to search from: the path's DN, or the domain's root for a server-only path.</summary>
        Friend Function SearchBase() As String
            If isRootDse Then Return ""
            If pathDn <> "" Then Return pathDn
            Return Ds.FirstValue(Ds.RootDse(Connection), "defaultNamingContext")
        End Function

        Private Function Entry() As LdapEntry
            ' The entry is read once and kept for the object's life; unlike the real class, this
            ' stub has no RefreshCache or CommitChanges to reread or write the cache.
            If loaded IsNot Nothing Then Return loaded
            Dim found As LdapEntry
            If isRootDse Then
                found = Ds.RootDse(Connection)
            Else
                Dim entries As List(Of LdapEntry) = Ds.Search(Connection, SearchBase(), LdapConnection.SCOPE_BASE, "(objectClass=*)", {"*", "nTSecurityDescriptor"}, 0, True)
                found = If(entries.Count > 0, entries(0), Nothing)
            End If
            If found Is Nothing Then Throw New DirectoryServicesCOMException("There is no such object on the server.", &H80072030, Nothing)
            Dim props As New PropertyCollection
            Dim schema As Dictionary(Of String, AttributeSyntax) = Ds.Schema(Connection)
            For Each attr As LdapAttribute In found.getAttributeSet()
                Dim syntax As AttributeSyntax = Nothing
                schema.TryGetValue(attr.Name, syntax)
                Dim values As New PropertyValueCollection(If(syntax Is Nothing, attr.Name, syntax.Name))
                For Each raw As SByte() In attr.ByteValueArray
                    values.Items.Add(Ds.Typed(Connection, If(isRootDse, Nothing, syntax), raw, False))
                Next
                props.Add(values)
            Next
            loaded = found
            loadedProperties = props
            Return loaded
        End Function

        ''' <summary>The relative name with its prefix, e.g. "CN=Users"; "RootDSE" for the root DSE.</summary>
        Public ReadOnly Property Name As String
            Get
                If isRootDse Then Return "RootDSE"
                Return Ds.FirstRdn(Entry().DN)
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return entryPath
            End Get
        End Property

        Public ReadOnly Property Guid As System.Guid
            Get
                Dim value As Object = Properties("objectGUID").Value
                If value Is Nothing Then Throw New DirectoryServicesCOMException("The object has no GUID.", &H8000500D, Nothing)
                Return New System.Guid(DirectCast(value, Byte()))
            End Get
        End Property

        Public ReadOnly Property Parent As DirectoryEntry
            Get
                Return New DirectoryEntry(PathOf(Ds.ParentDn(Entry().DN)), UserName, Password, AuthenticationTypes.Secure)
            End Get
        End Property

        ''' <summary>The most derived object class, as the schema writes it (user, domainDNS...).</summary>
        Public ReadOnly Property SchemaClassName As String
            Get
                Dim classes As List(Of String) = Ds.AllValues(Entry(), "objectClass")
                If isRootDse OrElse classes.Count = 0 Then Return Nothing
                Return classes(classes.Count - 1)
            End Get
        End Property

        Public ReadOnly Property Properties As PropertyCollection
            Get
                Entry()
                Return loadedProperties
            End Get
        End Property

        Public ReadOnly Property ObjectSecurity As ActiveDirectorySecurity
            Get
                Dim attr As LdapAttribute = Entry().getAttribute("nTSecurityDescriptor")
                If attr Is Nothing Then Return Nothing
                Dim security As New ActiveDirectorySecurity
                security.SetSecurityDescriptorBinaryForm(Ds.Bytes(attr.ByteValue))
                Return security
            End Get
        End Property
    End Class

    ''' <summary>The properties of a DirectoryEntry; enumerates PropertyValueCollection.</summary>
    Public Class PropertyCollection
        Implements IEnumerable

        Private ReadOnly items As New List(Of PropertyValueCollection)
        Private ReadOnly byName As New Dictionary(Of String, PropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Friend Sub Add(values As PropertyValueCollection)
            items.Add(values)
            byName(values.PropertyName) = values
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property

        ''' <summary>An absent property gives an empty collection.</summary>
        Default Public ReadOnly Property Item(propertyName As String) As PropertyValueCollection
            Get
                Dim found As PropertyValueCollection = Nothing
                If byName.TryGetValue(propertyName, found) Then Return found
                Return New PropertyValueCollection(propertyName)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function
    End Class

    ''' <summary>The values of one property: Value is the value when there is one, an Object()
    ''' when there are more, Nothing when there is none.</summary>
    Public Class PropertyValueCollection
        Implements IEnumerable

        Friend ReadOnly Items As New List(Of Object)

        Friend Sub New(name As String)
            PropertyName = name
        End Sub

        Public ReadOnly Property PropertyName As String

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return Items(index)
            End Get
        End Property

        ''' <summary>
        ''' Value is read-only here, and the collection has no Add or Remove; the real Value can
        ''' also be set.
        ''' </summary>
        Public ReadOnly Property Value As Object
            Get
                If Items.Count = 0 Then Return Nothing
                If Items.Count = 1 Then Return Items(0)
                Return Items.ToArray()
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Items.GetEnumerator()
        End Function
    End Class

End Namespace
