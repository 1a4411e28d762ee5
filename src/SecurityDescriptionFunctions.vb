' Turns Active Directory security descriptors into readable text. One function reads an ADSI
' security descriptor and builds one semicolon-delimited string. That string holds the header
' fields, the control bits that are set and, for each DACL entry, its trustee, rights, type and
' flags. The other function copies a directory entry's binary descriptor into a managed security
' object. It scans the explicit access rules for a deny on one object-type GUID and returns "True"
' or "False" as text. Both pass any exception to InsertErrorLog and still return what they built.
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Windows.Forms.DataVisualization.Charting
Imports ActiveDs

Module SecurityDescriptionFunctions
#Region "CanChangePasswordStatus"
    ''' <summary>
    ''' Expects a late-bound argument whose value property holds an IADsSecurityDescriptor. If that
    ''' read fails, an empty string is returned; if a later step throws, the text built so far is
    ''' returned.
    ''' </summary>
    Public Function GetAdObjetcSecurityDescription(ByVal AdObjectSDValue As Object) As String
        Dim SecDescription As String = ""
        Try
            Dim objSecurityDesc As IADsSecurityDescriptor = AdObjectSDValue.value
            SecDescription = "Revision: " + objSecurityDesc.Revision.ToString.Trim + ";"
            SecDescription = SecDescription + "Owner: " + objSecurityDesc.Owner.ToString.Trim + ";"
            SecDescription = SecDescription + "Owner Defaulted: " + objSecurityDesc.OwnerDefaulted.ToString.Trim + ";"
            SecDescription = SecDescription + "Group: " + objSecurityDesc.Group.ToString.Trim + ";"
            SecDescription = SecDescription + "Group Defaulted: " + objSecurityDesc.GroupDefaulted.ToString.Trim + ";"
            SecDescription = SecDescription + "System ACL Defaulted: " + objSecurityDesc.SaclDefaulted.ToString.Trim + ";"
            SecDescription = SecDescription + "Discretionary ACL Defaulted: " + objSecurityDesc.DaclDefaulted.ToString.Trim + ";"

            ' Each known control bit that is set appends its name, in a fixed order. For example,
            ' &H8004 gives "ControlMasks:SE_DACL_PRESENT;SE_SELF_RELATIVE;".
            Dim ControlMasks As Long = objSecurityDesc.Control
            SecDescription += "ControlMasks:"

            If (ControlMasks And &H1) <> 0 Then SecDescription += "SE_OWNER_DEFAULTED;"
            If (ControlMasks And &H2) <> 0 Then SecDescription += "SE_GROUP_DEFAULTED;"
            If (ControlMasks And &H4) <> 0 Then SecDescription += "SE_DACL_PRESENT;"
            If (ControlMasks And &H8) <> 0 Then SecDescription += "SE_DACL_DEFAULTED;"
            If (ControlMasks And &H10) <> 0 Then SecDescription += "SE_SACL_PRESENT;"
            If (ControlMasks And &H20) <> 0 Then SecDescription += "SE_SACL_DEFAULTED;"
            If (ControlMasks And &H400) <> 0 Then SecDescription += "SE_DACL_AUTO_INHERITED;"
            If (ControlMasks And &H800) <> 0 Then SecDescription += "SE_SACL_AUTO_INHERITED;"
            If (ControlMasks And &H1000) <> 0 Then SecDescription += "SE_DACL_PROTECTED;"
            If (ControlMasks And &H2000) <> 0 Then SecDescription += "SE_SACL_PROTECTED;"
            If (ControlMasks And &H8000L) <> 0 Then SecDescription += "SE_SELF_RELATIVE;"
            ' With no known bit set, the segment would end in a bare colon, so a semicolon is
            ' added, giving "ControlMasks:;".
            If Not SecDescription.EndsWith(";") Then SecDescription += ";"

            Dim objDACL As IADsAccessControlList = objSecurityDesc.DiscretionaryAcl
            Dim ACECount As Long = 0

            ' ACEs are numbered from 1 in enumeration order. Each one appends its own NumAce,
            ' Trustee, AccessMasks, AccessType and AccessFlags segments.
            For Each objACE As IADsAccessControlEntry In objDACL
                ACECount += 1
                SecDescription += "NumAce --> " + ACECount.ToString + ";"
                SecDescription = SecDescription + "Trustee: " + objACE.Trustee.ToString.Trim + ";"

                If Not SecDescription.EndsWith(";") Then SecDescription += ";"
                ' Follows the same pattern as the control bits: a mask of &H30 yields
                ' "ADS_RIGHT_DS_READ_PROP;ADS_RIGHT_DS_WRITE_PROP;". Set bits not tested below are
                ' not reported.
                Dim AceMasks As Long = objACE.AccessMask

                SecDescription += "AccessMasks:"

                If (AceMasks And &H10000) <> 0 Then SecDescription += "ADS_RIGHT_DELETE;"
                If (AceMasks And &H20000) <> 0 Then SecDescription += "ADS_RIGHT_READ_CONTROL;"
                If (AceMasks And &H40000) <> 0 Then SecDescription += "ADS_RIGHT_WRITE_DAC;"
                If (AceMasks And &H80000) <> 0 Then SecDescription += "ADS_RIGHT_WRITE_OWNER;"
                If (AceMasks And &H80000000) <> 0 Then SecDescription += "ADS_RIGHT_GENERIC_READ;"
                If (AceMasks And &H40000000) <> 0 Then SecDescription += "ADS_RIGHT_GENERIC_WRITE;"
                If (AceMasks And &H20000000) <> 0 Then SecDescription += "ADS_RIGHT_GENERIC_EXECUTE;"
                If (AceMasks And &H10000000) <> 0 Then SecDescription += "ADS_RIGHT_GENERIC_ALL;"
                If (AceMasks And &H1) <> 0 Then SecDescription += "ADS_RIGHT_DS_CREATE_CHILD;"
                If (AceMasks And &H2) <> 0 Then SecDescription += "ADS_RIGHT_DS_DELETE_CHILD;"
                If (AceMasks And &H4) <> 0 Then SecDescription += "ADS_RIGHT_ACTRL_DS_LIST;"
                If (AceMasks And &H8) <> 0 Then SecDescription += "ADS_RIGHT_DS_SELF;"
                If (AceMasks And &H10) <> 0 Then SecDescription += "ADS_RIGHT_DS_READ_PROP;"
                If (AceMasks And &H20) <> 0 Then SecDescription += "ADS_RIGHT_DS_WRITE_PROP;"
                If (AceMasks And &H40) <> 0 Then SecDescription += "ADS_RIGHT_DS_DELETE_TREE;"
                If (AceMasks And &H80) <> 0 Then SecDescription += "ADS_RIGHT_DS_LIST_OBJECT;"
                If (AceMasks And &H100) <> 0 Then SecDescription += "ADS_RIGHT_DS_CONTROL_ACCESS;"

                If Not SecDescription.EndsWith(";") Then SecDescription += ";"

                SecDescription += "AccessType:"

                ' Only four type codes are named; any other is written in hex, so type 7 becomes
                ' "UNKNOWN TYPE: 7;".
                If objACE.AceType = 5 Then
                    SecDescription += "ADS_ACETYPE_ACCESS_ALLOWED_OBJECT;"
                ElseIf objACE.AceType = 6 Then
                    SecDescription += "ADS_ACETYPE_ACCESS_DENIED_OBJECT;"
                ElseIf objACE.AceType = 0 Then
                    SecDescription += "ADS_ACETYPE_ACCESS_ALLOWED;"
                ElseIf objACE.AceType = 1 Then
                    SecDescription += "ADS_ACETYPE_ACCESS_DENIED;"
                Else
                    SecDescription += "UNKNOWN TYPE: " + Hex(objACE.AceType).ToString.Trim + ";"
                End If
                If Not SecDescription.EndsWith(";") Then SecDescription += ";"

                SecDescription += "AccessFlags:"

                ' The object and inherited-object GUIDs are read only when their flag bit marks
                ' them as present. With both bits clear, the segment is just "AccessFlags:;".
                If (objACE.Flags And 1) <> 0 Then
                    SecDescription += "ADS_FLAG_OBJECT_TYPE_PRESENT - "
                    SecDescription = SecDescription + "ObjectType: " + objACE.ObjectType.ToString.Trim + ";"
                End If
                If (objACE.Flags And 2) <> 0 Then
                    SecDescription += "ADS_FLAG_INHERITED_OBJECT_TYPE_PRESENT  - "
                    SecDescription = SecDescription + "InheritedObjectType: " + objACE.InheritedObjectType.ToString.Trim + ";"
                End If
                If Not SecDescription.EndsWith(";") Then SecDescription += ";"
            Next
        Catch e As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Function", e)
        End Try
        Return SecDescription
    End Function
    ''' <summary>
    ''' Starts from "True", and only a matching deny rule changes it to "False". If reading the
    ''' descriptor throws before a match, the error is logged and "True" is returned.
    ''' </summary>
    Public Function GetUserCanChangePasswordStatus(ByVal AdObjectSDValue As DirectoryServices.DirectoryEntry) As String
        Dim ChangePWDStatus As String = "True"
        Try
            Dim ACL As New DirectoryServices.ActiveDirectorySecurity
            ' Round-trips the descriptor through its binary form so the rules can be read from a
            ' fresh ActiveDirectorySecurity object.
            ACL.SetSecurityDescriptorBinaryForm(AdObjectSDValue.ObjectSecurity.GetSecurityDescriptorBinaryForm())

            ' Only explicit rules are taken; inherited ones are excluded. Identities are
            ' translated to NTAccount names so they can be compared as plain text below.
            Dim rules As System.Security.AccessControl.AuthorizationRuleCollection = ACL.GetAccessRules(True, False, Type.GetType("System.Security.Principal.NTAccount"))
            Dim IdentityReferenceValue As String

            ' The loop stops at the first deny rule on that object-type GUID whose identity is
            ' Everyone or NT AUTHORITY\SELF. Allow rules, other GUIDs and other trustees leave the
            ' status unchanged.
            For Each rule As DirectoryServices.ActiveDirectoryAccessRule In rules
                If rule.ObjectType.ToString = "ab721a53-1e2f-11d0-9819-00aa0040529b" Then
                    If rule.AccessControlType = Security.AccessControl.AccessControlType.Deny Then
                        IdentityReferenceValue = rule.IdentityReference.ToString
                        If IdentityReferenceValue = "Everyone" Then
                            ChangePWDStatus = "False"
                            Exit For
                        ElseIf IdentityReferenceValue = "NT AUTHORITY\SELF" Then
                            ChangePWDStatus = "False"
                            Exit For
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
            InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod.Name, "Function", ex)
        End Try
        Return ChangePWDStatus
    End Function
#End Region

End Module
