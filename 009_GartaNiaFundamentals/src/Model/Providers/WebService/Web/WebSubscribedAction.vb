' Sends subscribed-action operations for the web model to a remote service. Each method builds a
' Provider.Request with named values, runs the matching Job through WebServiceProvider, and maps
' the reply back. XML becomes one action via FromXml or a list via FromXmlString, and text becomes
' an Integer id. A server null on a load becomes Nothing.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.Web

    Public Class WebSubscribedAction
        Inherits Providers.Web.WebSubscribedAction

        Public Sub New(provider As WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Returns the inherited Provider as the web-service type, giving access to Execute.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As WebService.Provider
            Get
                Return Provider
            End Get
        End Property

        Public Overrides Function LoadById(SubscribedActionId As Integer) As Model.Web.WebSubscribedAction
            Dim request As New Provider.Request
            request.Parameters.Add("subscribedActionId", SubscribedActionId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSubscribedActionLoad, request)
            ' A null reply means nothing was found and is passed on as Nothing.
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The XML element is rebuilt into an action bound to this provider.
                Dim webSubscribedAction As Model.Web.WebSubscribedAction = Model.Web.WebSubscribedAction.FromXml(Provider, response.ToXmlElement)
                Return webSubscribedAction
            End If
        End Function

        Public Overrides Sub Delete(SubscribedActionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("SubscribedActionId", SubscribedActionId)
            WebServiceProvider.Execute(Job.WebSubscribedActionDelete, request)
        End Sub

        Public Overrides Function Save(WebSubscribedAction As Model.Web.WebSubscribedAction) As Integer
            Dim request As New Provider.Request
            ' The action is serialised whole with ToXmlString into one parameter.
            request.Parameters.Add("webSubscribedAction", WebSubscribedAction.ToXmlString)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSubscribedActionSave, request)
            ' The reply is parsed with CInt, so "8" returns 8 and non-numeric text raises
            ' InvalidCastException.
            Return CInt(response.ToString)
        End Function

        ''' <summary>
        ''' Sends no parameters. A null reply gives Nothing; otherwise the reply text is parsed into
        ''' a list by FromXmlString, which is given the provider's WebSubscribedAction member.
        ''' </summary>
        Public Overrides Function LoadAvailable() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebSubscribedAction)
            Dim request As New Provider.Request
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.WebSubscribedActionLoadAvailable, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.Web.WebSubscribedAction).FromXmlString(Provider.WebSubscribedAction, response.ToString)
            End If
        End Function

    End Class

End Namespace
