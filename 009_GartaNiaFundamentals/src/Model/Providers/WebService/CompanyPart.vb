' Each method turns a company-part call into a request for the shared web service provider, which
' it reaches through WebServiceProvider. The reply is read back as a company part or a list of
' them. When the response reports ServerReturnedNull, both methods return Nothing and never touch
' the reply text.
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService
Public Class CompanyPart
    Inherits Model.Providers.CompanyPart

    Public Sub New(provider As WebService.Provider)
        MyBase.New(provider)
    End Sub

    Public ReadOnly Property WebServiceProvider As Provider
        Get
            Return DirectCast(Me.Provider, Provider)
        End Get
    End Property
    ''' <summary>
    ''' FromXml is given "company" along with the provider. CType then requires the parsed part to
    ''' be a Model.Part.CompanyPart, or it throws InvalidCastException.
    ''' </summary>
    Public Overrides Function LoadById(CompanyId As Integer) As Model.Part.CompanyPart
        Dim request As New Provider.Request
        request.Parameters.Add("companyId", CompanyId)
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.LoadByIdCompanyPart, request)
        If response.ServerReturnedNull Then Return Nothing
        Return CType(Model.Part.Part.FromXml(Me.Provider, response.ToXmlElement(), "company"), Model.Part.CompanyPart)
    End Function
    Public Overrides Function Model_LoadAll() As GartaNiaObjectList(Of Model.Part.CompanyPart)
        Dim request As New Provider.Request
        Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetAllCompanyPart, request)
        If response.ServerReturnedNull Then Return Nothing
        Dim parts As New GartaNiaObjectList(Of Model.Part.CompanyPart)
        ' The list is parsed from the raw reply text, with Me.Provider.Company passed as its
        ' context. The empty list built just above is replaced by the result.
        parts = GartaNiaObjectList(Of Model.Part.CompanyPart).FromXmlString(Me.Provider.Company, response.ToString())
        Return parts
    End Function
End Class
End Namespace
