' Stand-in for the Windows directory client (System.DirectoryServices.DirectorySearcher over
' ADSI): LDAP searches from an entry, read page by page, values typed as DirectorySearcher types
' them (large integers as Long, descriptors as Byte()).
Imports System.Collections.Generic
Imports System.ComponentModel
Imports Novell.Directory.Ldap

Namespace System.DirectoryServices

    Public Enum SearchScope
        Subtree = 2
    End Enum

    Public Class DirectorySearcher
        Inherits Component

        Public Sub New(searchRoot As DirectoryEntry)
            Me.SearchRoot = searchRoot
        End Sub

        Private ReadOnly SearchRoot As DirectoryEntry
        Public Property Filter As String = "(objectClass=*)"
        Public Property SearchScope As SearchScope = SearchScope.Subtree
        ''' <summary>Entries a page; FindAll always pages, 1000 a page when this is 0.</summary>
        Public Property PageSize As Integer

        Public Function FindOne() As SearchResult
            ' Reads every match across all pages before returning the first, whereas the real
            ' FindOne asks the server for one entry.
            For Each result As SearchResult In FindAll()
                Return result
            Next
            Return Nothing
        End Function

        ''' <summary>Every match, page by page; referrals are not followed.</summary>
        Public Function FindAll() As SearchResultCollection
            Dim c As DsConnection = SearchRoot.Connection
            Dim schema As Dictionary(Of String, AttributeSyntax) = Ds.Schema(c)
            Dim results As New SearchResultCollection
            ' The search is always paged, so every match comes back; with PageSize 0 the real
            ' class makes one unpaged search that the server caps at its size limit.
            For Each found As LdapEntry In Ds.Search(c, SearchRoot.SearchBase(), CInt(SearchScope), Filter, {"*"}, If(PageSize > 0, PageSize, 1000))
                Dim result As New SearchResult(SearchRoot, found.DN)
                For Each attr As LdapAttribute In found.getAttributeSet()
                    Dim syntax As AttributeSyntax = Nothing
                    schema.TryGetValue(attr.Name, syntax)
                    Dim values As New ResultPropertyValueCollection
                    For Each raw As SByte() In attr.ByteValueArray
                        values.Add(Ds.Typed(c, syntax, raw, True))
                    Next
                    result.Properties.Add(attr.Name, values)
                Next
                Dim adsPath As New ResultPropertyValueCollection
                adsPath.Add(result.Path)
                result.Properties.Add("adspath", adsPath)
                results.Add(result)
            Next
            Return results
        End Function
    End Class

    Public Class SearchResult
        Private ReadOnly root As DirectoryEntry

        Friend Sub New(searchRoot As DirectoryEntry, dn As String)
            root = searchRoot
            Path = searchRoot.PathOf(dn)
        End Sub

        Public ReadOnly Property Path As String
        Public ReadOnly Property Properties As New ResultPropertyCollection

        Public Function GetDirectoryEntry() As DirectoryEntry
            Return New DirectoryEntry(Path, root.UserName, root.Password, AuthenticationTypes.Secure)
        End Function
    End Class

    Public Class SearchResultCollection
        Inherits ReadOnlyCollectionBase
        Implements IDisposable

        Friend Sub Add(result As SearchResult)
            InnerList.Add(result)
        End Sub

        ''' <summary>
        ''' Empty, as the results are already in memory; the real collection frees its unmanaged
        ''' search handle here.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>The properties of a search result by name (any case); an absent name gives an
    ''' empty collection.</summary>
    Public Class ResultPropertyCollection
        Private ReadOnly byName As New Dictionary(Of String, ResultPropertyValueCollection)(StringComparer.OrdinalIgnoreCase)

        Friend Sub Add(name As String, values As ResultPropertyValueCollection)
            byName(name) = values
        End Sub

        Default Public ReadOnly Property Item(name As String) As ResultPropertyValueCollection
            Get
                Dim found As ResultPropertyValueCollection = Nothing
                If byName.TryGetValue(name, found) Then Return found
                Return New ResultPropertyValueCollection
            End Get
        End Property
    End Class

    Public Class ResultPropertyValueCollection
        Inherits ReadOnlyCollectionBase

        Friend Sub Add(value As Object)
            InnerList.Add(value)
        End Sub

        Default Public ReadOnly Property Item(index As Integer) As Object
            Get
                Return InnerList(index)
            End Get
        End Property
    End Class

End Namespace
