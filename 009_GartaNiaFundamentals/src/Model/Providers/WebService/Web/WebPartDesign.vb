Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPartDesign.
    ''' </summary>
    Public Class WebPartDesign
        Inherits Model.Providers.Web.WebPartDesign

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
        ''' Checks if a web part design name is unique
        ''' </summary>
        ''' <param name="id">The id. This id is excluded in the check.</param>
        ''' <param name="name">The name to check.</param>
        ''' <returns>True or false.</returns>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' The id to leave out of the uniqueness check goes under the plain key "id", not
            ' "WebPartDesignId".
            request.Parameters.Add("id", id)
            request.Parameters.Add("name", name)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.CheckWebPartDesignName, request)

            ' A null reply yields False, the same result as a negative answer.
            If response.ServerReturnedNull Then
                Return False
            Else
                ' CType reads "True" or "False" in any casing, or a number where "0" gives False.
                ' Other text raises InvalidCastException.
                Return CType(response.ToString(), Boolean)
            End If

        End Function


        ''' <summary>
        ''' Loads a web part design by id.
        ''' </summary>
        ''' <param name="WebPartDesignId">The web part design id.</param>
        ''' <returns>A web part design instance.</returns>
        Public Overrides Function LoadById(WebPartDesignId As Integer) As Model.Web.WebPartDesign

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartDesignId", WebPartDesignId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartDesignById, request)

            ' A null reply returns Nothing, so callers must check before using the design.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebPartDesign.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all web part designs.
        ''' </summary>
        ''' <returns>A list of web part designs.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPartDesign)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartDesign, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartDesign).FromXmlString(Provider.WebPartDesign, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web part design by id.
        ''' </summary>
        ''' <param name="WebPartDesignId">The web part design id.</param>
        Public Overrides Sub Delete(WebPartDesignId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartDesignId", WebPartDesignId)
            WebServiceProvider.Execute(Job.DeleteWebPartDesign, request)

        End Sub

        ''' <summary>
        ''' Saves a web part design.
        ''' </summary>
        ''' <param name="WebPartDesign">The web part design instance to save.</param>
        ''' <returns>The web part design id.</returns>
        Public Overrides Function Save(WebPartDesign As Model.Web.WebPartDesign) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartDesign", WebPartDesign.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPartDesign, request)

            ' CType turns the reply text into the id, so "3" gives 3. Non-numeric text raises
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

#End Region

    End Class

End Namespace
