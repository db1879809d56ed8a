' Provides web service versions of the address format store and the address-format-country store.
' Each method adds named parameters to a request, runs one job through WebServiceProvider.Execute
' and converts the reply. Reply text becomes an Integer or Boolean, and reply XML becomes objects.
' A null reply becomes 0, False or Nothing, depending on the return type. The two classes share
' only the provider given at construction.
Namespace Model.Providers.WebService
Public Class AddressFormat : Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.AddressFormat


    Sub New(ByVal Provider As Provider)
        MyBase.New(provider)
    End Sub
    ''' <summary>
    ''' Casts the base provider to the web service Provider type so that Execute can be called;
    ''' another provider type makes CType throw.
    ''' </summary>
    Public ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(provider, Provider)
        End Get
    End Property

#Region " Save "
    ''' <summary>
    ''' Sends the whole format as an XML string and reads the reply text with CInt as the saved id.
    ''' For example, a reply of "42" returns 42, while non-numeric text makes CInt throw. A null
    ''' reply returns 0.
    ''' </summary>
    Public Overrides Function Save(ByVal addressFormat As Fundamentals.Model.AddressBook.AddressFormat) As Integer
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormat", addressFormat.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatSave, request)
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

#End Region

#Region " Other "

    ''' <summary>
    ''' The reply is read as a single XML element and built into one format with the current
    ''' provider.
    ''' </summary>
    Public Overrides Function LoadById(ByVal addressFormatId As Integer) As Fundamentals.Model.AddressBook.AddressFormat
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatId", addressFormatId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormat_LoadById, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Fundamentals.Model.AddressBook.AddressFormat.FromXml(Me.Provider, response.ToXmlElement)
        End If
    End Function

    ''' <summary>
    ''' Nothing on a null reply. Otherwise the reply text is parsed as a list, with the provider's
    ''' AddressFormat entry building each item.
    ''' </summary>
    Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormat)
        Dim request As New Provider.Request()
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormat_LoadAll, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim dataList As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormat)()
            Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormat).FromXmlString(Me.Provider.AddressFormat, response.ToString())
        End If
    End Function

    ''' <summary>
    ''' CBool converts reply text such as "True" or "False". A null reply gives False, which callers
    ''' cannot tell apart from a format that is not in use.
    ''' </summary>
    Public Overrides Function InUse(ByVal addressFormatId As Integer) As Boolean
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatId", addressFormatId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormat_InUse, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

    ''' <summary>
    ''' Sends both the id and the name and returns the server's Boolean answer. A null reply gives
    ''' False.
    ''' </summary>
    Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
        Dim request As New Provider.Request()
        request.Parameters.Add("id", id)
        request.Parameters.Add("name", name)
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormat_CheckName, request)
        If response.ServerReturnedNull Then
            Return False
        Else
            Return CBool(response.ToString)
        End If
    End Function

    ''' <summary>
    ''' Any reply is discarded; the caller gets no confirmation beyond Execute returning.
    ''' </summary>
    Public Overrides Sub Delete(ByVal addressFormatId As Integer)
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatId", addressFormatId)
        WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatDel, request)
    End Sub

#End Region

End Class

''' <summary>
''' Follows the same request and reply pattern as AddressFormat for the country entries attached to
''' an address format.
''' </summary>
Public Class AddressFormatContry : Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.AddressFormatCountry

    Sub New(ByVal Provider As Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider() As Provider
        Get
            Return CType(provider, Provider)
        End Get
    End Property

    ''' <summary>
    ''' Returns the reply text converted with CInt as the saved id, or 0 when the server returned
    ''' null.
    ''' </summary>
    Public Overrides Function Save(ByVal addressFormatCountry As Fundamentals.Model.AddressBook.AddressFormatCountry) As Integer

        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatCountry", addressFormatCountry.ToXmlString())
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatCountry_Save, request)
        If response.ServerReturnedNull Then
            Return 0
        Else
            Return CInt(response.ToString)
        End If
    End Function

    Public Overrides Sub Delete(ByVal addressFormatCountryId As Integer)
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatCountryId", addressFormatCountryId)
        WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatCountry_Del, request)
    End Sub
    ''' <summary>
    ''' Builds one country entry from the reply element, or returns Nothing on a null reply.
    ''' </summary>
    Public Overrides Function LoadById(ByVal addressFormatCountryId As Integer) As Fundamentals.Model.AddressBook.AddressFormatCountry
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatCountryId", addressFormatCountryId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatCountry_LoadByID, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Return Fundamentals.Model.AddressBook.AddressFormatCountry.FromXml(Me.Provider, response.ToXmlElement)
        End If
    End Function

    ''' <summary>
    ''' Lists the country entries of one format. A null reply gives Nothing, and otherwise the
    ''' provider's AddressFormatCountry entry builds each item.
    ''' </summary>
    Public Overrides Function LoadByAddressFormat(ByVal addressFormatId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormatCountry)
        Dim request As New Provider.Request()
        request.Parameters.Add("addressFormatId", addressFormatId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Fundamentals.Enums.Job.AddressFormatCountry_LoadbyFormat, request)
        If response.ServerReturnedNull Then
            Return Nothing
        Else
            Dim dataList As New GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormatCountry)()
            Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressFormatCountry).FromXmlString(Me.Provider.AddressFormatCountry, response.ToString())
        End If
    End Function


End Class
End Namespace
