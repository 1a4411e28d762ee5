' Stand-in for the ActiveDs COM interop (Active DS Type Library), which does not exist off
' Windows: only the interfaces the program reads. Their objects are made by the
' System.DirectoryServices stand-in from a binary security descriptor.
Namespace ActiveDs

    Public Interface IADsSecurityDescriptor
        ReadOnly Property Revision As Integer
        ReadOnly Property Control As Integer
        ReadOnly Property Owner As String
        ReadOnly Property OwnerDefaulted As Boolean
        ReadOnly Property Group As String
        ReadOnly Property GroupDefaulted As Boolean
        ReadOnly Property DiscretionaryAcl As Object
        ReadOnly Property DaclDefaulted As Boolean
        ReadOnly Property SaclDefaulted As Boolean
    End Interface

    Public Interface IADsAccessControlList
        Inherits IEnumerable
    End Interface

    Public Interface IADsAccessControlEntry
        ReadOnly Property AccessMask As Integer
        ReadOnly Property AceType As Integer
        ReadOnly Property Flags As Integer
        ReadOnly Property ObjectType As String
        ReadOnly Property InheritedObjectType As String
        ReadOnly Property Trustee As String
    End Interface

End Namespace
