Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPartContentTemplate.
    ''' </summary>
    Public Class WebPartContentTemplate
        Inherits Model.Providers.Web.WebPartContentTemplate

#Region " Constructors "

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The WebService Provider.</param>
        Public Sub New(provider As Provider)
            ' The provider is stored by the base class and cast back by WebServiceProvider.
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' The constructor only accepts this provider type, so the cast holds while the base keeps
        ''' the instance it was given. Any other type raises InvalidCastException.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads web part content template by id.
        ''' </summary>
        ''' <param name="webPartContentTemplateId">The web part content template id.</param>
        ''' <param name="checkInUse">Whether to check if the template is in use.</param>
        ''' <returns>A web part content template instance.</returns>
        Public Overrides Function LoadById(webPartContentTemplateId As Integer, checkInUse As Boolean) As Model.Web.WebPartContentTemplate

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartContentTemplateId", webPartContentTemplateId)
            ' CheckInUse is sent along with the id, so the same id can give a different reply
            ' depending on this flag.
            request.Parameters.Add("CheckInUse", checkInUse)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartContentTemplateById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebPartContentTemplate.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads a web part content template by name.
        ''' </summary>
        ''' <param name="name">The web part content template name.</param>
        ''' <param name="type">The web part content template type.</param>
        ''' <returns>A web part content template instance.</returns>
        Public Overrides Function LoadByName(name As String, type As Model.Web.WebPartContentTemplateType) As Model.Web.WebPartContentTemplate

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("Name", name)
            ' The enum is sent as its integer value, so a member whose value is 2 goes over as 2.
            ' Renumbering the enum changes what the service receives.
            request.Parameters.Add("Type", CInt(type))
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartContentTemplateByName, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebPartContentTemplate.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all web part content templates.
        ''' </summary>
        ''' <returns>A list of web part content templates.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartContentTemplates, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartContentTemplate).FromXmlString(Provider.WebPartContentTemplate, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Loads all web part content templates by type.
        ''' </summary>
        ''' <param name="type">The web part content template type.</param>
        ''' <returns>A list of web part content templates.</returns>
        Public Overrides Function LoadByType(type As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebPartContentTemplate)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' This job receives the key in lower case ("type"), unlike the capitalised keys sent
            ' by the other jobs in this class.
            request.Parameters.Add("type", type)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartContentTemplatesByType, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartContentTemplate).FromXmlString(Provider.WebPartContentTemplate, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web part content template by id.
        ''' </summary>
        ''' <param name="webPartContentTemplateId">The web part content template id.</param>
        Public Overrides Sub Delete(webPartContentTemplateId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartContentTemplateId", webPartContentTemplateId)
            ' The reply is ignored, so this method gives no sign of whether anything was removed.
            WebServiceProvider.Execute(Job.DeleteWebPartContentTemplate, request)

        End Sub

        ''' <summary>
        ''' Saves a web part content template.
        ''' </summary>
        ''' <param name="webPartContentTemplate">The web part content template instance to save.</param>
        ''' <returns>The web part content template id.</returns>
        Public Overrides Function Save(webPartContentTemplate As Model.Web.WebPartContentTemplate) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartContentTemplate", webPartContentTemplate.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPartContentTemplate, request)

            ' CType turns the reply text into the id, so "12" gives 12. Non-numeric text raises
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        ''' <summary>
        ''' Checks if a web part content template name is unique
        ''' </summary>
        ''' <param name="webPartContentTemplateId">The web part content template id. This id is excluded in the check.</param>
        ''' <param name="name">The name to check.</param>
        ''' <returns>True or false.</returns>
        Public Overrides Function CheckName(webPartContentTemplateId As Integer, name As String) As Boolean

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' This job receives lower-case keys ("webPartContentTemplateId", "name"), which differ
            ' in casing from LoadById.
            request.Parameters.Add("webPartContentTemplateId", webPartContentTemplateId)
            request.Parameters.Add("name", name)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CheckWebPartContentTemplateName, request)

            ' A null reply yields False, the same result as a negative answer from the service.
            If response.ServerReturnedNull Then
                Return False
            Else
                ' CType accepts "True" or "False" in any casing, and numeric text where "0" gives
                ' False and any other number gives True. Other text raises InvalidCastException.
                Return CType(response.ToString(), Boolean)
            End If

        End Function

#End Region

    End Class

End Namespace
