' Stores one tracked authenticator session for a user: its key, client IP address, user agent and
' last validation time, with length limits published as constants. The shared GetLatestSession and
' Track methods first reject a null provider and then hand lookup and tracking to the provider's
' AuthenticatorSession accessor. ToXml writes six attributes on the element the base class builds,
' and FromXml reads those same six attribute names back into a new instance.
Namespace Model.Web
    Public Class AuthenticatorSession
        Inherits GartaNiaObject

        Public Property AuthenticatorSessionId As Integer

        Public Property UserId As Integer

        Public Property LastValidated As Date

        ''' <summary>
        ''' Upper bound on the session key length that callers can check values against.
        ''' </summary>
        Public Const SessionKeyMaxLength As Integer = 300
        Public Property SessionKey As String
        Public Property UserAgent As String
        ''' <summary>
        ''' Upper bound on the IP address text length that callers can check values against.
        ''' </summary>
        Public Const IpAddressMaxLength As Integer = 50
        Public Property IpAddress As String

        ''' <summary>
        ''' Friend, so code outside the assembly gets instances only through Create, FromXml or the
        ''' provider lookups.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Public Overrides Sub Reload()
        End Sub

        ''' <summary>
        ''' Fails fast with ArgumentNullException, so a new session never holds a null provider.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As AuthenticatorSession
            If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
            Return New AuthenticatorSession(provider)
        End Function

        ''' <summary>
        ''' Only guards the provider; how the user id and session key are matched is left to the
        ''' provider's accessor.
        ''' </summary>
        Public Shared Function GetLatestSession(provider As Provider, userId As Integer, sessionKey As String) As AuthenticatorSession
            if provider is nothing then throw new ArgumentNullException(nameof(provider))
            return provider.AuthenticatorSession.GetLatestSession(userId, sessionKey)
        End Function

        ''' <summary>
        ''' Returns whatever Integer the provider's Track produces, passing all four values through
        ''' unchanged.
        ''' </summary>
        Public Shared Function Track(provider As Provider, userId As Integer, sessionKey As String, ipAddress As String, userAgent As String) As Integer
            if provider is nothing then throw new ArgumentNullException(nameof(provider))
            return provider.AuthenticatorSession.Track(userId, sessionKey, ipAddress, userAgent)
        End Function


        ''' <summary>
        ''' The attribute names written here must stay identical to the ones FromXml reads, or a
        ''' round trip loses that field.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
            Dim authenticatorSessionElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)
            SetAttribute(authenticatorSessionElement, "authenticatorSessionId", AuthenticatorSessionId)
            SetAttribute(authenticatorSessionElement, "userId", UserId)
            SetAttribute(authenticatorSessionElement, "sessionKey", SessionKey)
            SetAttribute(authenticatorSessionElement, "lastValidated", LastValidated)
            SetAttribute(authenticatorSessionElement, "ipAddress", IpAddress)
            SetAttribute(authenticatorSessionElement, "userAgent", UserAgent)
            Return authenticatorSessionElement
        End Function
        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As AuthenticatorSession
            ' The element name must equal the class name, so an element named WebHook raises
            ' ArgumentException before any attribute is read.
            If currentElement.Name <> GetType(AuthenticatorSession).Name Then Throw New ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(AuthenticatorSession).Name}. Was {currentElement.Name}.")
            Return New AuthenticatorSession(provider) With {
                .AuthenticatorSessionId = GetInteger(currentElement, "authenticatorSessionId"),
                .UserId = GetInteger(currentElement, "userId"),
                .SessionKey = GetString(currentElement, "sessionKey"),
                .LastValidated = GetDate(currentElement, "lastValidated"),
                .IpAddress = GetString(currentElement, "ipAddress"),
                .UserAgent = GetString(currentElement, "userAgent")
        }
        End Function
    End Class
End Namespace
