' Implements the web-service provider for WebPasswordReset records by packing each call's
' arguments into a Provider.Request and running it through WebServiceProvider.Execute under a Job
' value. Single-record loads rebuild an object from the response's XML element, the list load
' parses the response text into a GartaNiaObjectList, and Save returns the id parsed from the
' response text. Every load returns Nothing when the server reports a null result, so callers must
' check for it.
Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPasswordReset.
    ''' </summary>
    Public Class WebPasswordReset
        Inherits Model.Providers.Web.WebPasswordReset

#Region " Constructors "

        ''' <summary>
        ''' Constructor.
        ''' </summary>
        ''' <param name="provider">The WebService Provider.</param>
        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region " Properties "

        Public ReadOnly Property WebServiceProvider As Provider
            Get
                ' DirectCast throws InvalidCastException if the inherited Provider is not the
                ' web-service Provider type, so every Execute call below depends on this cast
                ' succeeding.
                Return DirectCast(Provider, Provider)
            End Get
        End Property

#End Region

#Region " Methods "

        ''' <summary>
        ''' Loads WebPasswordReset by id.
        ''' </summary>
        ''' <param name="webPasswordResetId">The id of the WebPasswordReset to load.</param>
        ''' <returns>A WebPasswordReset instance.</returns>
        Public Overrides Function LoadById(webPasswordResetId As Integer) As Model.Web.WebPasswordReset

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' Keys in this file begin lowercase, unlike the sibling providers; the string is the
            ' parameter name sent with the request, so changing it changes what the service
            ' receives.
            request.Parameters.Add("webPasswordResetId", webPasswordResetId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPasswordResetById, request)

            ' A null server result maps to Nothing rather than an empty object, and only a
            ' non-null response is parsed.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Single objects are read from the response as an XmlElement, whereas the list in
                ' LoadAll is parsed from the response text.
                Return Model.Web.WebPasswordReset.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads a WebPasswordReset by token.
        ''' </summary>
        ''' <param name="token">The token.</param>
        ''' <returns>A WebPasswordReset instance.</returns>
        Public Overrides Function LoadByToken(token As String) As Model.Web.WebPasswordReset

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The token is sent as given; no empty or Nothing check is made here.
            request.Parameters.Add("token", token)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPasswordResetByToken, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Built the same way as in LoadById, so a token lookup and an id lookup yield
                ' objects of identical shape.
                Return Model.Web.WebPasswordReset.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all WebPasswordResets.
        ''' </summary>
        ''' <returns>A list of WebPasswordResets.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPasswordReset)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The request carries no parameters; the Job value alone selects what the service
            ' returns.
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPasswordResets, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Provider.WebPasswordReset is handed to FromXmlString together with the raw
                ' response text to build each list item.
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPasswordReset).FromXmlString(Provider.WebPasswordReset, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a WebPasswordReset by id.
        ''' </summary>
        ''' <param name="webPasswordResetId">The id of the WebPasswordReset to delete.</param>
        Public Overrides Sub Delete(webPasswordResetId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("webPasswordResetId", webPasswordResetId)
            ' The response is not read, so Delete gives the caller no sign of whether a record was
            ' removed.
            WebServiceProvider.Execute(Job.DeleteWebPasswordReset, request)

        End Sub

        ''' <summary>
        ''' Saves a WebPasswordReset.
        ''' </summary>
        ''' <param name="webPasswordReset">The WebPasswordReset to save.</param>
        ''' <returns>The id of the WebPasswordReset that has been saved.</returns>
        Public Overrides Function Save(webPasswordReset As Model.Web.WebPasswordReset) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The whole record travels as its XML string under a single parameter.
            request.Parameters.Add("webPasswordReset", webPasswordReset.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPasswordReset, request)

            ' CType converts the response text to Integer and throws InvalidCastException when the
            ' text is not a valid number.
            Return CType(response.ToString(), Integer)

        End Function

#End Region

    End Class

End Namespace
