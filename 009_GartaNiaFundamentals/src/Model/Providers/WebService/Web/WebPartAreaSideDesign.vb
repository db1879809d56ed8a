Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPartAreaSideDesign.
    ''' </summary>
    Public Class WebPartAreaSideDesign
        Inherits Model.Providers.Web.WebPartAreaSideDesign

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
        ''' Loads a web part area side design by id.
        ''' </summary>
        ''' <param name="WebPartAreaSideDesignId">The web part area side design id.</param>
        ''' <returns>A web part area side design instance.</returns>
        Public Overrides Function LoadById(WebPartAreaSideDesignId As Integer) As Model.Web.WebPartAreaSideDesign

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaSideDesignId", WebPartAreaSideDesignId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartAreaSideDesignById, request)

            ' A null reply returns Nothing, so callers must check before using the side design.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebPartAreaSideDesign.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all web part area side designs.
        ''' </summary>
        ''' <returns>A list of web part area side designs.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPartAreaSideDesign)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartAreaSideDesign, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartAreaSideDesign).FromXmlString(Provider.WebPartAreaSideDesign, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web part area side design by id.
        ''' </summary>
        ''' <param name="WebPartAreaSideDesignId">The web part area side design id.</param>
        Public Overrides Sub Delete(WebPartAreaSideDesignId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaSideDesignId", WebPartAreaSideDesignId)
            ' The reply is ignored, so this method gives no sign of whether anything was removed.
            WebServiceProvider.Execute(Job.DeleteWebPartAreaSideDesign, request)

        End Sub

        ''' <summary>
        ''' Saves a web part area side design.
        ''' </summary>
        ''' <param name="WebPartAreaSideDesign">The web part area side design instance to save.</param>
        ''' <returns>The web part area side design id.</returns>
        Public Overrides Function Save(WebPartAreaSideDesign As Model.Web.WebPartAreaSideDesign) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaSideDesign", WebPartAreaSideDesign.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPartAreaSideDesign, request)

            ' CType turns the reply text into the id, so "5" gives 5. Non-numeric text raises
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        ''' <summary>
        ''' Loads all web part area side designs by web part area design id.
        ''' </summary>
        ''' <param name="webPartAreaDesignId">The web part area design id.</param>
        ''' <returns>The web part area side design list.</returns>
        Public Overrides Function LoadByWebPartAreaDesignId(webPartAreaDesignId As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebPartAreaSideDesign)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            ' Side designs are looked up through the id of their area design, not their own id.
            request.Parameters.Add("WebPartAreaDesignId", webPartAreaDesignId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartAreaSideDesignByWebPartAreaDesignId, request)

            ' A null reply gives Nothing rather than an empty list, so callers must check before
            ' looping.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartAreaSideDesign).FromXmlString(Provider.WebPartAreaSideDesign, response.ToString())
            End If

        End Function

#End Region

    End Class

End Namespace
