' Web-service implementation of the Office property-profile provider. Each override sends named
' parameters through WebServiceProvider.Execute and converts the reply. The two list loaders walk
' the reply XML themselves: they accept only a root named after the PropertyProfile class plus
' "List" and build each child with PropertyProfile.FromXml. LoadById checks the root name the same
' way. Scalar replies are converted with CType.
Imports System.Xml
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Job
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports CommonClasses

Namespace Model.Providers.WebService.MicrosoftOfficeProperty

    Public Class PropertyProfile
        Inherits GartaNia.Fundamentals.Model.Providers.MicrosoftOfficeProperty.PropertyProfile

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends the profile's XML string and converts the reply text to Integer with CType. A
        ''' non-numeric reply raises InvalidCastException, and this method has no server-null check.
        ''' </summary>
        Public Overrides Function Save(propertyProfile As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile) As Integer

            Dim request = New Provider.Request()
            request.Parameters.Add("propertyProfile", propertyProfile.ToXmlString())

            Return CType(WebServiceProvider.Execute(PropertyProfile_Save, request).ToString(), Integer)
        End Function

        Public Overrides Sub Delete(profileId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("profileId", profileId.ToString())
            WebServiceProvider.Execute(PropertyProfile_Delete, request)
        End Sub

        ''' <summary>
        ''' The reply text becomes a Boolean through CType, so "False" or "0" gives False. A
        ''' server-side null also gives False.
        ''' </summary>
        Public Overrides Function InUse(profileId As Integer) As Boolean
            Dim request = New Provider.Request()
            request.Parameters.Add("profileId", profileId.ToString())

            Dim response = WebServiceProvider.Execute(PropertyProfile_InUse, request)

            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

        ''' <summary>
        ''' profileId goes out as text and the type as its enum Integer. The Boolean conversion and
        ''' null handling are the same as in InUse.
        ''' </summary>
        Public Overrides Function CheckName(profileId As Integer, name As String, [type] As PropertyProfileType) As Boolean

            Dim request = New Provider.Request()
            request.Parameters.Add("profileId", profileId.ToString())
            request.Parameters.Add("name", name)
            request.Parameters.Add("type", CType([type], Integer))

            Dim response = WebServiceProvider.Execute(PropertyProfile_CheckName, request)

            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

        Public Overrides Function LoadByType([type] As PropertyProfileType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)
            Dim request = New Provider.Request()
            request.Parameters.Add("type", CType([type], Integer))

            Dim response = WebServiceProvider.Execute(PropertyProfile_LoadByType, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim fieldList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)()
            Dim element = response.ToXmlElement()

            ' The expected root name comes from GetType(...).Name, so it is "PropertyProfileList",
            ' and renaming the class changes it. Any other root, or a root with no children,
            ' leaves the list empty instead of returning Nothing.
            If element.Name = GetType(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile).Name + "List" AndAlso element.HasChildNodes() Then
                ' The loop variable is typed XmlElement, so every child node must be an element. A
                ' text or comment child would raise InvalidCastException on the implicit cast.
                For Each child As XmlElement In element.ChildNodes
                    fieldList.Add(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.FromXml(Provider, child))
                Next child
            End If

            Return fieldList
        End Function

        ''' <summary>
        ''' Parses the reply the same way as LoadByType, for a request keyed by documentTypeId sent
        ''' as an Integer.
        ''' </summary>
        Public Overrides Function LoadPrimaryProfiles(documentTypeId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)
            '10048014
            Dim request = New Provider.Request()
            request.Parameters.Add("documentTypeId", documentTypeId)

            Dim response = WebServiceProvider.Execute(Designer_PropertyProfile_LoadPrimaryProfiles, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim fieldList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile)()
            Dim element = response.ToXmlElement()

            ' Same root check as LoadByType. A PropertyProfileList root with 3 child elements
            ' yields 3 profiles, while a root with another name yields an empty list.
            If element.Name = GetType(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile).Name + "List" AndAlso element.HasChildNodes() Then
                For Each child As XmlElement In element.ChildNodes
                    fieldList.Add(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.FromXml(Provider, child))
                Next child
            End If

            Return fieldList
        End Function

        ''' <summary>
        ''' Returns a profile only when the root element is named exactly "PropertyProfile", the
        ''' class name. A reply with any other root gives Nothing, the same result as a server-side
        ''' null.
        ''' </summary>
        Public Overrides Function LoadById(profileId As Integer) As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile
            Dim request = New Provider.Request()
            request.Parameters.Add("profileId", profileId.ToString())

            Dim response = WebServiceProvider.Execute(PropertyProfile_Load, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim profileElement = response.ToXmlElement()
            If profileElement.Name = GetType(GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile).Name Then
                Return GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.PropertyProfile.FromXml(Provider, profileElement)
            End If

            Return Nothing
        End Function

    End Class
End Namespace
