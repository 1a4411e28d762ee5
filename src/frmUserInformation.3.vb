' Looks up display order and description for directory attributes in lstAttributeCharacteristics,
' and records each group's GUID, SID and name in lstObjectGUIDOfGroups. Lookups take the first
' matching entry, and any exception is logged rather than raised.
Imports System.DirectoryServices
Imports System.Security.Principal

Partial Public Class frmUserInformation
    Inherits System.Windows.Forms.Form

    Public Function GetAttributePresentationOrder(strAttribute As String) As Integer
        Dim iPresentationOrder As Integer = 100000
        Try
            For Each attributeChars As ClassAttributeCharacteristics In lstAttributeCharacteristics
                If attributeChars.Attribute = strAttribute Then
                    ' Order 1 gives 500 and order 3 gives 700, so steps are 100 apart; unmatched
                    ' attributes keep 100000 and sort after every listed one.
                    iPresentationOrder = 500 + (attributeChars.PresentationOrder - 1) * 100
                    Exit For
                End If
            Next

        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
        Return iPresentationOrder
    End Function
    Public Function GetAttributeDescription(strAttribute As String) As String
        ' Stays empty when no entry matches or an exception is logged.
        Dim strAttributeDescription As String = ""
        Try
            For Each attributeChars As ClassAttributeCharacteristics In lstAttributeCharacteristics
                If attributeChars.Attribute = strAttribute Then
                    strAttributeDescription = attributeChars.AttributeDescription
                    Exit For
                End If
            Next
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
        Return strAttributeDescription
    End Function
    Private Sub GetGroupInformation(srGroupSearchResult As SearchResult)
        Dim lstStrAttributes As New List(Of String)
        Try
            ' The GUID bytes become one hex string without dashes before
            ' ADFunctions.GetGUIDFromString converts them.
            Dim strGroupObjectGUID As String = ADFunctions.GetGUIDFromString(BitConverter.ToString(CType(srGroupSearchResult.Properties("objectGUID")(0), Byte())).Replace("-", ""))
            ' Reads the binary SID from offset 0 and turns it into its S-1-... text form.
            Dim strGroupObjectSID As String = New SecurityIdentifier(CType(srGroupSearchResult.Properties("objectSid")(0), Byte()), 0).ToString()
            lstStrAttributes.Add(strGroupObjectGUID)
            lstStrAttributes.Add(strGroupObjectSID)
            lstStrAttributes.Add(CStr(srGroupSearchResult.Properties("Name")(0)))
            ' Each entry holds GUID, SID and name in that order; an exception before this line
            ' adds nothing for the group.
            lstObjectGUIDOfGroups.Add(lstStrAttributes)
        Catch ex As Exception
            InsertRecords.InsertErrorLog(System.Reflection.MethodInfo.GetCurrentMethod().Name, "Procedure", ex)
        End Try
    End Sub

End Class
