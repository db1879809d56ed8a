' Web-service implementation of the Office-property provider. Save, Delete, LoadByProfileId and
' CheckName each send named parameters through WebServiceProvider.Execute, and only the loader and
' the name check read the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Enums.Job
Imports GartaNia.Fundamentals.Model.MicrosoftOfficeProperty
Imports CommonClasses

Namespace Model.Providers.WebService.MicrosoftOfficeProperty
    Public Class [Property]
        Inherits GartaNia.Fundamentals.Model.Providers.MicrosoftOfficeProperty.Property

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Sends the property whole as its XML string under "property". Nothing comes back to the
        ''' caller, unlike the Integer returned by PropertyProfile.Save.
        ''' </summary>
        Public Overrides Sub Save([property] As GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)

            Dim request = New Provider.Request()
            request.Parameters.Add("property", [property].ToXmlString())
            WebServiceProvider.Execute(Property_Save, request)
        End Sub

        ''' <summary>
        ''' The id is sent as text through ToString, whereas CheckName sends profileId as a raw
        ''' Integer.
        ''' </summary>
        Public Overrides Sub Delete(propertyId As Integer)
            Dim request = New Provider.Request()
            request.Parameters.Add("propertyId", propertyId.ToString())
            WebServiceProvider.Execute(Property_Delete, request)
        End Sub

        ''' <summary>
        ''' The profile id goes out as text. The reply text is parsed into a list with FromXmlString
        ''' and Provider.Property, and a server-side null gives Nothing.
        ''' </summary>
        Public Overrides Function LoadByProfileId(profileId As Integer) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)
            Dim request = New Provider.Request()
            request.Parameters.Add("profileId", profileId.ToString())

            Dim response = WebServiceProvider.Execute(Property_LoadByProfileId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim fieldList = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property)()
            Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.MicrosoftOfficeProperty.Property).FromXmlString(Provider.Property, response.ToString())

        End Function

        ''' <summary>
        ''' Mixes value types: propertyId goes out as text, profileId as an Integer and propertyType
        ''' as its enum Integer. The reply text converts to Boolean through CType, and a server-side
        ''' null gives False.
        ''' </summary>
        Public Overrides Function CheckName(propertyId As Integer, name As String, profileId As Integer, propertyType As PropertyType) As Boolean
            Dim request = New Provider.Request()

            request.Parameters.Add("propertyId", propertyId.ToString())
            request.Parameters.Add("name", name)
            request.Parameters.Add("profileId", profileId)
            request.Parameters.Add("propertyType", CType(propertyType, Integer))
            Dim response = WebServiceProvider.Execute(Property_CheckName, request)

            If response.ServerReturnedNull Then
                Return False
            End If

            Return CType(response.ToString(), Boolean)
        End Function

    End Class
End Namespace
