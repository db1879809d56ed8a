' Holds one stored client IP address record with its blocked flag and attempt count, and passes
' every load, save, delete and login-state change to the provider's IPAddress store. Each instance
' keeps the Provider it was built with, and the instance Save and Delete use it. The shared
' methods take a provider explicitly and reject Nothing before delegating. ToXml and FromXml use
' the same four attribute names, so an element written by one can be read back by the other.
Imports GartaNia.Fundamentals.Model.Web

Namespace Model.Web

    Public Class IPAddress
        Inherits GartaNiaObject

#Region "Declarations"

        Private _IPAddressId As Integer

        Public Const IPAddressMaxLength As Integer = 15
        Private _IpAddress As String

        Private _Blocked As Boolean
        Private _Attempts As Integer
#End Region

#Region "Constructors...."

        ''' <summary>
        ''' Friend, so code outside this assembly gets instances only through Create or FromXml; the
        ''' provider goes to the base class, where Save and Delete later read it as Me.Provider.
        ''' </summary>
        Friend Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
#End Region

#Region "Factory...."
        ''' <summary>
        ''' Checks for a null provider here, so a missing provider fails at creation instead of at
        ''' the first Save or Delete.
        ''' </summary>
        Public Shared Function Create(provider As Provider) As IPAddress
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return New IPAddress(provider)
        End Function
#End Region

#Region "Properties...."
        Public Property IPAddressId() As Integer
            Get
                Return _IPAddressId
            End Get
            Set(ByVal Value As Integer)
                _IPAddressId = Value
            End Set
        End Property

        Public Property IpAddress() As String
            Get
                Return _IpAddress
            End Get
            Set(value As String)
                _IpAddress = value
            End Set
        End Property

        Public Property Blocked As Boolean
            Get
                Return _Blocked
            End Get
            Set(value As Boolean)
                _Blocked = value
            End Set
        End Property

        Public Property Attempts As Integer
            Get
                Return _Attempts
            End Get
            Set(value As Integer)
                _Attempts = value
            End Set
        End Property
#End Region

#Region "Methods...."
        Public Overrides Sub Reload()
        End Sub


        ''' <summary>
        ''' Values are written as attributes on the element returned by the base call, under the
        ''' exact names FromXml reads back.
        ''' </summary>
        Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement


            ' Create a new element and append it to the parent element

            Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

            ' Set the properties as attributes
            SetAttribute(currentElement, "iPAddressId", IPAddressId)
            SetAttribute(currentElement, "iPAddress", IpAddress)
            SetAttribute(currentElement, "blocked", Blocked)
            SetAttribute(currentElement, "attempts", Attempts)

            Return currentElement
        End Function

        Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As IPAddress
            ' Accepts only an element named exactly IPAddress, the class name. The attribute names
            ' below must stay identical to those in ToXml, or a round trip loses values.
            If currentElement.Name <> GetType(IPAddress).Name Then
                Throw New System.ArgumentException($"The tag name of the current element in the XML is not correct. Expected: {GetType(IPAddress).Name}. Was {currentElement.Name}.")
            End If
            Dim ips = New IPAddress(provider)
            ips.IPAddressId = SerializableObject.GetInteger(currentElement, "iPAddressId")
            ips.IpAddress = SerializableObject.GetString(currentElement, "iPAddress")
            ips.Attempts = SerializableObject.GetInteger(currentElement, "attempts")
            ips.Blocked = SerializableObject.GetBoolean(currentElement, "blocked")
            Return ips
        End Function
#End Region

#Region "Static functions...."
        Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of IPAddress)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.IPAddress.LoadAll()
        End Function
        Public Shared Sub Delete(provider As Provider, iPAddress As String)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            provider.IPAddress.Delete(iPAddress)
        End Sub

        ''' <summary>
        ''' Deletion is keyed on the address text, not the id. Afterwards the id is reset to 0,
        ''' which is Nothing for an Integer.
        ''' </summary>
        Public Sub Delete()
            Me.Provider.IPAddress.Delete(Me.IpAddress)
            Me.IPAddressId = Nothing
        End Sub

        ''' <summary>
        ''' Returns the id reported by the store's Save but, unlike the instance Save, does not copy
        ''' it onto the passed object.
        ''' </summary>
        Public Shared Function Save(provider As Provider, IPAddress As IPAddress) As Integer
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If
            Return provider.IPAddress.Save(IPAddress)
        End Function
        Public Sub Save()
            ' NOTE: You have to assign the return value to the current table
            ' object here, because it might be a new object that should be
            ' referenced instead of the current
            Me.IPAddressId = Me.Provider.IPAddress.Save(Me)
        End Sub
        Public Shared Sub SetLoginState(provider As Provider, ipAddress As String, blocked As Boolean, attempts As Integer)
            If provider Is Nothing Then
                Throw New ArgumentNullException("provider")
            End If

            ' The state is stored before any notification. Settings is called only when blocked is
            ' True, so clearing a block or only updating attempts triggers nothing.
            provider.IPAddress.SetLoginState(ipAddress, blocked, attempts)
            If blocked Then
                Settings.SystemInfoAdminsSendEmailAboutBlockedIPAddress(provider, ipAddress)
            End If

        End Sub


#End Region

    End Class

End Namespace
