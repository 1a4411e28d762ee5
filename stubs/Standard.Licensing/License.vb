' Stand-in for the Standard.Licensing library (not served here). Load reads a licence's whole XML
' text (Type, Expiration, AdditionalAttributes/Attribute name=...) and throws on a malformed one.
' The expiry check is real; the signature check always fails, since nothing here can verify the
' maker's signature, so no licence file ever passes validation.
Imports System.Globalization
Imports System.Xml.Linq
Imports Standard.Licensing.Validation

Namespace Standard.Licensing

    Public Enum LicenseType
        Trial = 1
        Standard = 2
    End Enum

    Public Class LicenseAttributes
        Private ReadOnly dicValues As New Dictionary(Of String, String)

        Friend Sub New(xeAttributes As XElement)
            If xeAttributes Is Nothing Then Return
            For Each xeAttribute In xeAttributes.Elements("Attribute")
                dicValues(CStr(xeAttribute.Attribute("name"))) = xeAttribute.Value
            Next
        End Sub

        Public Function [Get](name As String) As String
            Dim strValue As String = Nothing
            dicValues.TryGetValue(name, strValue)
            Return strValue
        End Function
    End Class

    Public Class License
        ' Load reads the whole text, so a malformed file fails there and nothing read later throws.
        Private Sub New(xeLicense As XElement)
            Type = CType([Enum].Parse(GetType(LicenseType), xeLicense.Element("Type").Value, True), LicenseType)
            Dim xeExpiration = xeLicense.Element("Expiration")
            Expiration = If(xeExpiration Is Nothing, DateTime.MaxValue, DateTime.Parse(xeExpiration.Value, CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal Or DateTimeStyles.AdjustToUniversal))
            AdditionalAttributes = New LicenseAttributes(xeLicense.Element("AdditionalAttributes"))
        End Sub

        Public Shared Function Load(xmlString As String) As License
            Return New License(XElement.Parse(xmlString))
        End Function

        Public ReadOnly Property Type As LicenseType
        Public ReadOnly Property Expiration As DateTime
        Public ReadOnly Property AdditionalAttributes As LicenseAttributes

        Public Function Validate() As ValidationChain
            Return New ValidationChain(Me)
        End Function
    End Class

End Namespace

Namespace Standard.Licensing.Validation

    Public Interface IValidationFailure
        ReadOnly Property Message As String
        ReadOnly Property HowToResolve As String
    End Interface

    Public Class LicenseExpiredValidationFailure
        Implements IValidationFailure
        Public ReadOnly Property Message As String = "The licence has expired." Implements IValidationFailure.Message
        Public ReadOnly Property HowToResolve As String = "Obtain a licence that has not expired." Implements IValidationFailure.HowToResolve
    End Class

    Public Class InvalidSignatureValidationFailure
        Implements IValidationFailure
        Public ReadOnly Property Message As String = "The licence signature could not be verified." Implements IValidationFailure.Message
        Public ReadOnly Property HowToResolve As String = "Obtain a licence signed with the product's key." Implements IValidationFailure.HowToResolve
    End Class

    ''' <summary>A list of checks, each with the condition under which it runs.</summary>
    Public Class ValidationChain
        Private ReadOnly objLicense As License
        Private ReadOnly lstChecks As New List(Of Func(Of License, IValidationFailure))
        Private ReadOnly lstConditions As New List(Of Func(Of License, Boolean))

        Friend Sub New(objLicense As License)
            Me.objLicense = objLicense
        End Sub

        Private Function AddCheck(check As Func(Of License, IValidationFailure)) As ValidationChain
            lstChecks.Add(check)
            lstConditions.Add(Function(lic) True)
            Return Me
        End Function

        Public Function ExpirationDate() As ValidationChain
            Return AddCheck(Function(lic) If(lic.Expiration > DateTime.UtcNow, Nothing, New LicenseExpiredValidationFailure()))
        End Function

        Public Function Signature(publicKey As String) As ValidationChain
            ' The publicKey argument is ignored, whereas the real library checks the licence's
            ' signature against that key.
            Return AddCheck(Function(lic) New InvalidSignatureValidationFailure())
        End Function

        Public Function [When](predicate As Func(Of License, Boolean)) As ValidationChain
            lstConditions(lstConditions.Count - 1) = predicate
            Return Me
        End Function

        Public Function [And]() As ValidationChain
            Return Me
        End Function

        Public Iterator Function AssertValidLicense() As IEnumerable(Of IValidationFailure)
            For i = 0 To lstChecks.Count - 1
                If lstConditions(i)(objLicense) Then
                    Dim objFailure = lstChecks(i)(objLicense)
                    If objFailure IsNot Nothing Then Yield objFailure
                End If
            Next
        End Function
    End Class

End Namespace
