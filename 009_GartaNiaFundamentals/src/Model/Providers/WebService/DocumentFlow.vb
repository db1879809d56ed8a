' Maps each document flow operation to a web service Job. Every method builds a Provider.Request,
' adds its arguments under fixed parameter names and runs it through WebServiceProvider.Execute.
' Replies are decoded in one of three ways: a single flow rebuilt from the response XML, a list
' parsed from the response string, or a scalar converted from the response text. Loaders and Save
' map a null reply to Nothing or 0, while the Boolean methods convert the text without that check.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentFlow
        Inherits Fundamentals.Model.Providers.DocumentFlow

#Region " Constructor "

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Relies on the inherited provider being the web service Provider; any other type
                ' raises InvalidCastException here.
                Return CType(Provider, Provider)
            End Get
        End Property

        Public Overrides Function LoadByNotificationId(ByVal notificationId As Integer) As Fundamentals.Model.DocumentFlow
            Dim request As New Provider.Request
            request.Parameters.Add("notificationId", notificationId)

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowByNotificationId, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Fundamentals.Model.DocumentFlow.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Function LoadById(ByVal DocumentFlowId As Integer) As Fundamentals.Model.DocumentFlow
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", DocumentFlowId)

            ' Differs from LoadByNotificationId only in the Job and the key documentFlowId; the
            ' reply handling is identical.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlow, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Fundamentals.Model.DocumentFlow.FromXml(Provider, response.ToXmlElement)
            End If
        End Function

        Public Overrides Sub Delete(ByVal documentFlowId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            WebServiceProvider.Execute(Job.DeleteDocumentFlow, request)
        End Sub

        Public Overrides Function IsRunningOnDocumentOrAttachment(ByVal documentId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            ' The reply text is converted directly with CType and never checked for a null reply.
            ' Text such as True or False becomes a Boolean, and anything else raises
            ' InvalidCastException.
            Return CType(WebServiceProvider.Execute(Job.IsRunningOnDocumentOrAttachment, request).ToString(), Boolean)
        End Function

        Public Overrides Function Save(ByVal documentFlow As Fundamentals.Model.DocumentFlow) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlow", documentFlow.ToXmlString())

            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlow, request)

            If response.ServerReturnedNull Then
                ' A null reply is reported as 0, which is the only sign to the caller that no id
                ' came back.
                Return 0
            Else
                ' The reply text is parsed as the flow id; for example a reply of 42 returns 42,
                ' and non-numeric text raises InvalidCastException.
                Return CType(response.ToString(), Integer)
            End If
        End Function

        Public Overrides Sub MarkDocumentVersionsAsApproved(documentFlowId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            WebServiceProvider.Execute(Job.MarkDocumentVersionsAsApproved, request)
        End Sub

        Public Overrides Function Cancel(ByVal documentFlowId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            ' Like IsRunningOnDocumentOrAttachment, converts the reply text to Boolean without
            ' checking for a null reply.
            Return CType(WebServiceProvider.Execute(Job.CancelDocumentFlow, request).ToString(), Boolean)
        End Function

        Public Overrides Function LoadAll(ByVal filterType As Fundamentals.Model.DocumentFlow.FilterType, ByVal userId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow)
            Dim request As New Provider.Request
            ' The filter enum is sent as its integer value, so the job receives the numeric
            ' member, not its name.
            request.Parameters.Add("filterType", CInt(filterType))
            request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowList, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow)
                ' Parses the list from the response string, handing the provider's DocumentFlow
                ' member to FromXmlString; a null reply yields Nothing instead of an empty list.
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow).FromXmlString(Me.Provider.DocumentFlow, response.ToString())
            End If
        End Function

        Public Overrides Function LoadUnsendedNotificationList() As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow)
            Dim request As New Provider.Request
            ' Sends an empty request; the Job alone selects which list comes back.
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetUnsendedNotificationList, request)

            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Dim result As New GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow)
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlow).FromXmlString(Me.Provider.DocumentFlow, response.ToString())
            End If
        End Function

    End Class

End Namespace
