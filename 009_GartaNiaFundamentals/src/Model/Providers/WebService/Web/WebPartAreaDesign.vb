Imports GartaNia.Fundamentals.Model.Web
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.WebService.Web

    ''' <summary>
    ''' WebService Provider for WebPartAreaDesign.
    ''' </summary>
    Public Class WebPartAreaDesign
        Inherits Model.Providers.Web.WebPartAreaDesign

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
        ''' Loads a web part area design by id.
        ''' </summary>
        ''' <param name="WebPartAreaDesignId">The web part area design id.</param>
        ''' <returns>A web part area design instance.</returns>
        Public Overrides Function LoadById(WebPartAreaDesignId As Integer) As Model.Web.WebPartAreaDesign

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaDesignId", WebPartAreaDesignId)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadWebPartAreaDesignById, request)

            ' A null reply returns Nothing, so callers must check before using the design.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Model.Web.WebPartAreaDesign.FromXml(Provider, response.ToXmlElement())
            End If

        End Function

        ''' <summary>
        ''' Loads all web part area designs.
        ''' </summary>
        ''' <returns>A list of web part area designs.</returns>
        Public Overrides Function LoadAll() As Model.GartaNiaObjectList(Of Model.Web.WebPartAreaDesign)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.LoadAllWebPartAreaDesign, request)

            ' A null reply gives Nothing rather than an empty list.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartAreaDesign).FromXmlString(Provider.WebPartAreaDesign, response.ToString())
            End If

        End Function

        ''' <summary>
        ''' Deletes a web part area design by id.
        ''' </summary>
        ''' <param name="WebPartAreaDesignId">The web part area design id.</param>
        Public Overrides Sub Delete(WebPartAreaDesignId As Integer)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaDesignId", WebPartAreaDesignId)
            ' The reply is ignored, so this method gives no sign of whether anything was removed.
            WebServiceProvider.Execute(Job.DeleteWebPartAreaDesign, request)

        End Sub

        ''' <summary>
        ''' Saves a web part area design.
        ''' </summary>
        ''' <param name="WebPartAreaDesign">The web part area design instance to save.</param>
        ''' <returns>The web part area design id.</returns>
        Public Overrides Function Save(WebPartAreaDesign As Model.Web.WebPartAreaDesign) As Integer

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("WebPartAreaDesign", WebPartAreaDesign.ToXmlString())
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.SaveWebPartAreaDesign, request)

            ' CType turns the reply text into the id, so "8" gives 8. Non-numeric text raises
            ' InvalidCastException.
            Return CType(response.ToString(), Integer)

        End Function

        ''' <summary>
        ''' Loads all web part area designs by parent id.
        ''' </summary>
        ''' <param name="parentId">The parent id.</param>
        ''' <param name="parentType">The parent type.</param>
        ''' <returns>A list of web part area designs.</returns>
        Public Overrides Function LoadByParentId(parentId As Integer, parentType As Integer) As Model.GartaNiaObjectList(Of Model.Web.WebPartAreaDesign)

            Dim request As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request = New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request()
            request.Parameters.Add("ParentId", parentId)
            ' ParentType is a plain Integer with no enum check, so any value is sent as given.
            request.Parameters.Add("ParentType", parentType)
            Dim response As GartaNia.Fundamentals.Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.WebLoadWebPartAreaDesignByParentId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebPartAreaDesign).FromXmlString(Provider.WebPartAreaDesign, response.ToString())
            End If

        End Function

#End Region

    End Class

End Namespace
