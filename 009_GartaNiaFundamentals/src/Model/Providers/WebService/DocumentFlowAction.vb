' Carries document flow action operations to the web service as Jobs, using the same
' request-building and reply-decoding pattern as the other providers in this namespace. Loaders
' return either one action rebuilt from response XML or a list parsed from the response string,
' with a null reply mapped to Nothing. Save returns the new id or 0. Commands such as Withdraw,
' ResendEmailNotification and SetTaskIdForActions send their ids and discard the reply. The two
' members in the local-only region throw NotImplementedException, so this provider cannot serve
' them.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService.Provider

Namespace Model.Providers.WebService
    Public Class DocumentFlowAction
        Inherits Fundamentals.Model.Providers.DocumentFlowAction

#Region " Constructor "

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

        Public ReadOnly Property WebServiceProvider() As Provider
            Get
                ' Throws InvalidCastException if the inherited provider is not the web service
                ' Provider.
                Return CType(Provider, Provider)
            End Get
        End Property

#Region " Public interface upon WebService "

        Public Overrides Function Save(ByVal DocumentFlowAction As Fundamentals.Model.DocumentFlowAction) As Integer
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowAction", DocumentFlowAction.ToXmlString())
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.SaveDocumentFlowAction, request)
            If response.ServerReturnedNull Then
                ' A null reply maps to 0; otherwise the reply text is parsed as the action id, for
                ' example 17 returns 17.
                Return 0
            Else
                Return CType(response.ToString(), Integer)
            End If
        End Function

        Public Overrides Function SaveResponse(ByVal documentFlowId As Integer, ByVal responseText As String, ByVal responseIcon() As Byte, ByVal responseInterpretation As Enums.DocumentFlowResponseType, ByVal comment As String, ByVal signMethod As DocumentFlowSignMethod) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            request.Parameters.Add("responseText", responseText)
            ' The icon is optional: when it is Nothing the responseIcon key is left out entirely
            ' instead of being sent empty. Otherwise the bytes travel as Base64 text, for example
            ' 3 bytes become 4 characters.
            If responseIcon IsNot Nothing Then
                request.Parameters.Add("responseIcon", System.Convert.ToBase64String(responseIcon))
            End If
            ' Both enums are sent as their integer values rather than their names.
            request.Parameters.Add("responseInterpretation", CInt(responseInterpretation))
            request.Parameters.Add("comment", comment)
            request.Parameters.Add("signMethod", CInt(signMethod))
            ' The reply text is converted straight to Boolean with no ServerReturnedNull check, so
            ' a reply that is not a Boolean form raises InvalidCastException.
            Return CType(WebServiceProvider.Execute(Job.SaveDocumentFlowActionResponse, request).ToString(), Boolean)
        End Function

        Public Overrides Function LoadByDocumentFlowIdUserId(ByVal documentFlowId As Integer, ByVal userId As Integer) As Fundamentals.Model.DocumentFlowAction
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            request.Parameters.Add("userId", userId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowActionByUserId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' The single action is rebuilt from the response XML element, with the inherited
                ' Provider passed to FromXml.
                Return Fundamentals.Model.DocumentFlowAction.FromXml(Provider, response.ToXmlElement())
            End If
        End Function

        Public Overrides Function LoadActiveByDocumentFlowId(ByVal documentFlowId As Integer, ByVal biggerThanDocumentFlowActionId As Integer) As Fundamentals.Model.DocumentFlowAction
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            ' This method only forwards both ids; which active action qualifies is decided by the
            ' GetActiveDocumentFlowAction Job.
            request.Parameters.Add("biggerThanDocumentFlowActionId", biggerThanDocumentFlowActionId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetActiveDocumentFlowAction, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return Fundamentals.Model.DocumentFlowAction.FromXml(Provider, response.ToXmlElement())
            End If
        End Function

        Public Overrides Function LoadActivesListByDocumentId(ByVal documentId As Integer, ByVal filterByCurrentUserId As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction)
            Dim request As New Provider.Request
            request.Parameters.Add("documentId", documentId)
            ' The flag is added as a Boolean value, unlike the enums in SaveResponse, which are
            ' converted to Integer first.
            request.Parameters.Add("filterByCurrentUserId", filterByCurrentUserId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetActiveDocumentFlowActionListByDocumentId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                ' Each list loader parses the response string through FromXmlString with the
                ' provider's DocumentFlowAction member; a null reply yields Nothing rather than an
                ' empty list.
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction).FromXmlString(Me.Provider.DocumentFlowAction, response.ToString())
            End If
        End Function

        Public Overrides Function LoadActivesListByDocumentVersionId(ByVal documentId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction)
            Dim request As New Provider.Request
            ' The documentId argument is sent under the key documentVersionId, which is the name
            ' the Job receives.
            request.Parameters.Add("documentVersionId", documentId)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetActiveDocumentFlowActionListByDocumentVersionId, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction).FromXmlString(Me.Provider.DocumentFlowAction, response.ToString())
            End If
        End Function

        Public Overrides Function LoadByDocumentFlowId(ByVal documentFlowId As Integer, ByVal recordsForMainDocumentOnly As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            ' recordsForMainDocumentOnly is forwarded as is; any narrowing of the records happens
            ' in the Job.
            request.Parameters.Add("recordsForMainDocumentOnly", recordsForMainDocumentOnly)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowActions, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction).FromXmlString(Me.Provider.DocumentFlowAction, response.ToString())
            End If
        End Function

        Public Overrides Function IsActiveExist(ByVal documentFlowId As Integer) As Boolean
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            ' Converts the reply text directly to Boolean; there is no null-reply check here.
            Return CType(WebServiceProvider.Execute(Job.IsActiveExist, request).ToString(), Boolean)
        End Function

        Public Overrides Sub SetTaskIdForActions(ByVal documentFlowId As Integer, ByVal userId As Integer, ByVal taskId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            request.Parameters.Add("userId", userId)
            request.Parameters.Add("taskId", taskId)
            ' The reply is discarded, so the caller gets no result back from the server for this
            ' command.
            WebServiceProvider.Execute(Job.SetTaskIdForDocFlowActions, request)
        End Sub

        Public Overrides Sub Withdraw(ByVal documentFlowActionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowActionId", documentFlowActionId)
            WebServiceProvider.Execute(Job.WithdrawDocumentFlowAction, request)
        End Sub

        Public Overrides Sub ResendEmailNotification(ByVal documentFlowActionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowActionId", documentFlowActionId)
            WebServiceProvider.Execute(Job.ResendEmailNotification, request)
        End Sub

        Public Overrides Sub SaveBumpedDocumentVersionId(ByVal documentFlowId As Integer, ByVal documentId As Integer, ByVal bumpedDocumentVersionId As Integer)
            Dim request As New Provider.Request
            request.Parameters.Add("documentFlowId", documentFlowId)
            request.Parameters.Add("documentId", documentId)
            request.Parameters.Add("bumpedDocumentVersionId", bumpedDocumentVersionId)

            ' Sends the flow, document and bumped version ids together in one job and discards the
            ' reply.
            WebServiceProvider.Execute(Job.SaveBumpedDocumentVersionId, request)
        End Sub

        Public Overrides Function LoadByListDocumentFlowIds(ByVal documentFlowIds As String) As GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction)
            Dim request As New Provider.Request
            ' The ids arrive as one string and are forwarded unchanged; this method neither splits
            ' nor validates them.
            request.Parameters.Add("documentFlowIds", documentFlowIds)
            Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetDocumentFlowActionsByListDocumentFlowIds, request)
            If response.ServerReturnedNull Then
                Return Nothing
            Else
                Return GartaNiaObjectList(Of Fundamentals.Model.DocumentFlowAction).FromXmlString(Me.Provider.DocumentFlowAction, response.ToString())
            End If
        End Function

#End Region

#Region "Methods which can be called only locally"
        Public Overrides Function GetDocumentVersionPathList(ByVal documentFlowId As Integer) As GartaNiaDictionary(Of Integer, String)
            ' Always throws NotImplementedException through this provider, matching the region's
            ' note that it can be called only locally.
            Throw New NotImplementedException("not implemented")
        End Function

        Public Overrides Sub SaveMD5(ByVal documentVersionId As Integer, ByVal md5Hash As String)
            ' Also always throws; nothing is sent to the server for this hash.
            Throw New NotImplementedException("not implemented")
        End Sub
#End Region

    End Class

End Namespace
