' Stand-in for the Windows directory client (ADSI's value objects and the security classes of
' System.DirectoryServices): large integers, DN-binary values and security descriptors, parsed
' here from the binary forms the server sends.
Imports System.Collections.Generic
Imports System.Security.AccessControl
Imports System.Security.Principal
Imports ActiveDs

Namespace System.DirectoryServices

    ''' <summary>A large integer (2.5.5.16) as ADSI gives it: read by HighPart and LowPart.</summary>
    Friend Class LargeInteger
        ''' <summary>
        ''' Read-only in this stub, while ADSI's IADsLargeInteger also lets HighPart and LowPart be
        ''' set.
        ''' </summary>
        Public ReadOnly Property HighPart As Integer
        Public ReadOnly Property LowPart As Integer

        Friend Sub New(value As Long)
            HighPart = CInt(value >> 32)
            LowPart = CInt(Ds.Signed32(value And &HFFFFFFFFL))
        End Sub
    End Class

    ''' <summary>A DN-binary value (2.5.5.7), "B:count:hex:dn".</summary>
    Friend Class DnWithBinary
        Public ReadOnly Property BinaryValue As Byte()
        Public ReadOnly Property DNString As String

        Friend Sub New(value As String)
            Dim parts As String() = value.Split(New Char() {":"c}, 4)
            Dim hex As String = parts(2)
            Dim binary(hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To binary.Length - 1
                binary(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            BinaryValue = binary
            DNString = parts(3)
        End Sub
    End Class

    ''' <summary>One ACE of a self-relative security descriptor.</summary>
    Friend Class RawAce
        Public AceType As Integer
        Public AceFlags As Integer
        Public Mask As Integer
        Public ObjectFlags As Integer
        Public ObjectType As Guid
        Public InheritedObjectType As Guid
        Public Sid As String
    End Class

    ''' <summary>The parts of a binary (self-relative) security descriptor.</summary>
    Friend Class RawDescriptor
        Public Revision As Integer
        Public Control As Integer
        Public Owner As String = ""
        Public Group As String = ""
        Public Dacl As New List(Of RawAce)

        Friend Sub New(sd As Byte())
            Revision = sd(0)
            Control = BitConverter.ToUInt16(sd, 2)
            Dim ownerOffset As Integer = BitConverter.ToInt32(sd, 4)
            Dim groupOffset As Integer = BitConverter.ToInt32(sd, 8)
            Dim daclOffset As Integer = BitConverter.ToInt32(sd, 16)
            If ownerOffset > 0 Then Owner = New SecurityIdentifier(sd, ownerOffset).Value
            If groupOffset > 0 Then Group = New SecurityIdentifier(sd, groupOffset).Value
            If daclOffset = 0 OrElse (Control And 4) = 0 Then Return
            Dim count As Integer = BitConverter.ToUInt16(sd, daclOffset + 4)
            Dim pos As Integer = daclOffset + 8
            For i As Integer = 1 To count
                Dim ace As New RawAce With {.AceType = sd(pos), .AceFlags = sd(pos + 1), .Mask = BitConverter.ToInt32(sd, pos + 4)}
                Dim sidPos As Integer = pos + 8
                If ace.AceType >= 5 AndAlso ace.AceType <= 8 Then
                    ace.ObjectFlags = BitConverter.ToInt32(sd, pos + 8)
                    sidPos = pos + 12
                    If (ace.ObjectFlags And 1) <> 0 Then
                        ace.ObjectType = New Guid(Slice(sd, sidPos, 16))
                        sidPos += 16
                    End If
                    If (ace.ObjectFlags And 2) <> 0 Then
                        ace.InheritedObjectType = New Guid(Slice(sd, sidPos, 16))
                        sidPos += 16
                    End If
                End If
                ace.Sid = New SecurityIdentifier(sd, sidPos).Value
                Dacl.Add(ace)
                pos += BitConverter.ToUInt16(sd, pos + 2)
            Next
        End Sub

        Private Shared Function Slice(data As Byte(), start As Integer, length As Integer) As Byte()
            Dim part(length - 1) As Byte
            Array.Copy(data, start, part, 0, length)
            Return part
        End Function
    End Class

    ''' <summary>nTSecurityDescriptor (2.5.5.15) as ADSI gives it to a DirectoryEntry.</summary>
    Friend Class SecurityDescriptor
        Implements IADsSecurityDescriptor

        Private ReadOnly sd As RawDescriptor
        Private ReadOnly acl As AccessControlList
        Private ReadOnly ownerName As String
        Private ReadOnly groupName As String

        Friend Sub New(binary As Byte(), c As DsConnection)
            sd = New RawDescriptor(binary)
            ownerName = If(sd.Owner = "", "", Ds.AccountName(sd.Owner, c))
            groupName = If(sd.Group = "", "", Ds.AccountName(sd.Group, c))
            acl = New AccessControlList
            For Each ace As RawAce In sd.Dacl
                acl.Entries.Add(New AccessControlEntry(ace, Ds.AccountName(ace.Sid, c)))
            Next
        End Sub

        Public ReadOnly Property Revision As Integer Implements IADsSecurityDescriptor.Revision
            Get
                Return sd.Revision
            End Get
        End Property
        Public ReadOnly Property Control As Integer Implements IADsSecurityDescriptor.Control
            Get
                Return sd.Control
            End Get
        End Property
        Public ReadOnly Property Owner As String Implements IADsSecurityDescriptor.Owner
            Get
                Return ownerName
            End Get
        End Property
        Public ReadOnly Property OwnerDefaulted As Boolean Implements IADsSecurityDescriptor.OwnerDefaulted
            Get
                Return (sd.Control And &H1) <> 0
            End Get
        End Property
        Public ReadOnly Property Group As String Implements IADsSecurityDescriptor.Group
            Get
                Return groupName
            End Get
        End Property
        Public ReadOnly Property GroupDefaulted As Boolean Implements IADsSecurityDescriptor.GroupDefaulted
            Get
                Return (sd.Control And &H2) <> 0
            End Get
        End Property
        Public ReadOnly Property DiscretionaryAcl As Object Implements IADsSecurityDescriptor.DiscretionaryAcl
            Get
                Return acl
            End Get
        End Property
        Public ReadOnly Property DaclDefaulted As Boolean Implements IADsSecurityDescriptor.DaclDefaulted
            Get
                Return (sd.Control And &H8) <> 0
            End Get
        End Property
        Public ReadOnly Property SaclDefaulted As Boolean Implements IADsSecurityDescriptor.SaclDefaulted
            Get
                Return (sd.Control And &H20) <> 0
            End Get
        End Property
    End Class

    Friend Class AccessControlList
        Implements IADsAccessControlList

        Friend ReadOnly Entries As New List(Of AccessControlEntry)

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Entries.GetEnumerator()
        End Function
    End Class

    Friend Class AccessControlEntry
        Implements IADsAccessControlEntry

        Private ReadOnly ace As RawAce
        Private ReadOnly trusteeName As String

        Friend Sub New(rawAce As RawAce, name As String)
            ace = rawAce
            trusteeName = name
        End Sub

        Public ReadOnly Property AccessMask As Integer Implements IADsAccessControlEntry.AccessMask
            Get
                Return ace.Mask
            End Get
        End Property
        Public ReadOnly Property AceType As Integer Implements IADsAccessControlEntry.AceType
            Get
                Return ace.AceType
            End Get
        End Property
        Public ReadOnly Property Flags As Integer Implements IADsAccessControlEntry.Flags
            Get
                Return ace.ObjectFlags
            End Get
        End Property
        Public ReadOnly Property ObjectType As String Implements IADsAccessControlEntry.ObjectType
            Get
                Return If((ace.ObjectFlags And 1) <> 0, ace.ObjectType.ToString("B").ToUpperInvariant, "")
            End Get
        End Property
        Public ReadOnly Property InheritedObjectType As String Implements IADsAccessControlEntry.InheritedObjectType
            Get
                Return If((ace.ObjectFlags And 2) <> 0, ace.InheritedObjectType.ToString("B").ToUpperInvariant, "")
            End Get
        End Property
        Public ReadOnly Property Trustee As String Implements IADsAccessControlEntry.Trustee
            Get
                Return trusteeName
            End Get
        End Property
    End Class

    ''' <summary>The security of a directory object, from its binary descriptor.</summary>
    Public Class ActiveDirectorySecurity
        Private binary As Byte()

        ''' <summary>
        ''' A new object holds no descriptor in this stub, so GetSecurityDescriptorBinaryForm gives
        ''' Nothing and GetAccessRules gives an empty collection until a binary form is set. The
        ''' .NET class starts with an empty descriptor and can return its binary form.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The bytes are only stored here, not parsed or checked as the .NET class does. A
        ''' malformed descriptor therefore fails, if at all, only when GetAccessRules parses it into
        ''' a RawDescriptor.
        ''' </summary>
        Public Sub SetSecurityDescriptorBinaryForm(binaryForm As Byte())
            binary = binaryForm
        End Sub

        ''' <summary>
        ''' Returns the same array that was set, so later changes to that array show through. The
        ''' .NET class builds a new array from its descriptor on each call.
        ''' </summary>
        Public Function GetSecurityDescriptorBinaryForm() As Byte()
            Return binary
        End Function

        ''' <summary>The access rules (allow and deny ACEs) of the DACL; identities as NTAccount
        ''' names for the well-known accounts (and SID text for others) or as SecurityIdentifier.</summary>
        Public Function GetAccessRules(includeExplicit As Boolean, includeInherited As Boolean, targetType As Type) As AuthorizationRuleCollection
            Dim rules As New AuthorizationRuleCollection
            If binary Is Nothing Then Return rules
            For Each ace As RawAce In New RawDescriptor(binary).Dacl
                Dim inherited As Boolean = (ace.AceFlags And &H10) <> 0
                If ace.Mask = 0 OrElse Not {0, 1, 5, 6}.Contains(ace.AceType) Then Continue For
                If (inherited AndAlso Not includeInherited) OrElse (Not inherited AndAlso Not includeExplicit) Then Continue For
                Dim identity As IdentityReference
                If targetType Is GetType(NTAccount) Then
                    identity = New NTAccount(Ds.AccountName(ace.Sid, Nothing))
                Else
                    identity = New SecurityIdentifier(ace.Sid)
                End If
                Dim inheritance As InheritanceFlags = CType(ace.AceFlags And 3, InheritanceFlags)
                Dim propagation As PropagationFlags = If(inheritance = InheritanceFlags.None, PropagationFlags.None, CType((ace.AceFlags >> 2) And 3, PropagationFlags))
                Dim type As AccessControlType = If(ace.AceType = 1 OrElse ace.AceType = 6, AccessControlType.Deny, AccessControlType.Allow)
                rules.AddRule(New ActiveDirectoryAccessRule(identity, ace.Mask, type, ace.ObjectType, inherited, inheritance, propagation, ace.InheritedObjectType))
            Next
            Return rules
        End Function
    End Class

    Public Class ActiveDirectoryAccessRule
        Inherits ObjectAccessRule

        ''' <summary>
        ''' Friend in this stub, so only this assembly can build rules, while the .NET class has
        ''' public constructors.
        ''' </summary>
        Friend Sub New(identity As IdentityReference, mask As Integer, type As AccessControlType, objectType As Guid, isInherited As Boolean, inheritance As InheritanceFlags, propagation As PropagationFlags, inheritedObjectType As Guid)
            MyBase.New(identity, mask, isInherited, inheritance, propagation, objectType, inheritedObjectType, type)
        End Sub
    End Class

End Namespace
