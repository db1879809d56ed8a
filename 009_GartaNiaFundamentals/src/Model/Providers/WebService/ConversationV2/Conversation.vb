' Sends conversation saves, mention-list updates and parent-based loads to the server through the
' web-service provider, one job per method, and turns the XML replies back into conversation
' lists. Each method builds a Request of named parameters, calls Execute with a ConversationV2 job
' and reads the Response. Both load methods follow one rule: a null reply from the server gives
' Nothing, and a reply that fails to parse is logged and gives an empty list. The paged load also
' returns loading info through its ByRef argument, taken from the feedback part of the reply.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Providers.WebService

Namespace Model.Providers.WebService.ConversationV2


    Public Class Conversation
        Inherits Model.Providers.ConversationV2.Conversation

        Sub New(provider As Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to the web-service type so Execute can be reached; the
        ''' constructor accepts only that type.
        ''' </summary>
        Public ReadOnly Property WebServiceProvider As Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property


        ''' <summary>
        ''' Sends the conversation as XML with the two parent log ids under the keys c, lEI and
        ''' lEDI; the reply text becomes the Integer result by implicit conversion, so a non-numeric
        ''' reply throws InvalidCastException.
        ''' </summary>
        Public Overrides Function Save(conversation As Model.ConversationV2.Conversation, parentObjectLogEntryId As Integer, parentObjectLogEntryDataId As Integer) As Integer
            Dim request As New Model.Providers.WebService.Provider.Request
            request.Parameters.Add("c", conversation.ToXmlString)
            request.Parameters.Add("lEI", parentObjectLogEntryId)
            request.Parameters.Add("lEDI", parentObjectLogEntryDataId)
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ConversationV2_Command_Save, request)
            Return response.ToString
        End Function

        Public Overrides Sub UpdateMentionedUsersIDs(recordId As Integer, IDs As String)
            Dim request As New Model.Providers.WebService.Provider.Request
            request.Parameters.Add("recordId", recordId.ToString)
            request.Parameters.Add("IDs", IDs)
            ' The response is never read; the call is made only for its effect on the server.
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ConversationV2_Command_UpdateMentionedUsersIDs, request)
        End Sub

        Public Overrides Function LoadByParent(recordId As Integer, tableId As Enums.TableId) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
            Dim request As New Model.Providers.WebService.Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ConversationV2_Command_LoadByParent, request)
            ' A null reply returns Nothing, which callers can tell apart from the empty list
            ' returned when parsing fails.
            If response.ServerReturnedNull Then
                Return Nothing
            End If
            ' Starts as an empty list and is replaced only when parsing succeeds, so a malformed
            ' reply still returns an empty list rather than Nothing.
            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
            Try
                toReturn = GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation).FromXmlString(Provider.ConversationV2, response.ToString)
            Catch ex As Exception
                ' The logging has its own Try so that a failure while logging cannot escape, and
                ' the method still returns toReturn.
                Try
                    Dim feedBackMessage As String = String.Format("13447401: Exception in process of handle responce" & vbCrLf & "LoadByRecordIdAndType wrong MainPartOfResponse: recordId: {0}, tableId: {1}", recordId.ToString, CInt(tableId).ToString) & vbCrLf & Environment.StackTrace
                    Dim exToLog As New Exception(feedBackMessage, ex)
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Provider, exToLog, True)
                Catch exInCatch As Exception
                End Try
            End Try
            Return toReturn
        End Function

        ''' <summary>
        ''' Follows the same pattern as LoadByParent, but the reply has two parts: the conversation
        ''' list and a feedback string that carries the ConversationLoadingInfo for the page.
        ''' </summary>
        Public Overrides Function LoadByParentAndPaging(recordId As Integer, tableId As Enums.TableId, amountPerPage As Integer, previousLoadedPageMinDate As Date, ByRef conversationLoadingInfo As Model.ConversationV2.ConversationLoadingInfo) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
            Dim request As New Model.Providers.WebService.Provider.Request
            request.Parameters.Add("recordId", recordId)
            request.Parameters.Add("tableId", tableId)
            request.Parameters.Add("amountPerPage", amountPerPage)
            request.Parameters.Add("previousLoadedPageMinDate", previousLoadedPageMinDate)
            Dim response As Model.Providers.WebService.Provider.Response = WebServiceProvider.Execute(Job.ConversationV2_Command_LoadByParentAndPaging, request)
            If response.ServerReturnedNull Then
                ' The ByRef info is cleared as well, so the caller does not keep info from an
                ' earlier page when the server returns null.
                conversationLoadingInfo = Nothing
                Return Nothing
            End If
            Dim responseMainPart As Model.Providers.WebService.Provider.Response = Nothing
            Dim responseFeedbackMessageStr As String = String.Empty
            ' The raw reply text is split into the main part and the feedback string, which are
            ' held in the two locals declared above.
            Functions.String.SplitFromResponce(WebServiceProvider, response.ToString, responseMainPart, responseFeedbackMessageStr)
            ' With an empty feedback string the caller's conversationLoadingInfo stays as passed
            ' in; if unpacking fails, the error is logged and the info likewise stays unchanged.
            If String.IsNullOrEmpty(responseFeedbackMessageStr) = False Then
                Try
                    conversationLoadingInfo = Model.ConversationV2.ConversationLoadingInfo.UnPackXml(WebServiceProvider, responseFeedbackMessageStr)
                Catch ex As Exception
                    GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Provider, ex, True)
                End Try
            End If
            Dim toReturn As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation)
            ' A missing or null main part skips parsing, so the method returns an empty list along
            ' with any loading info already unpacked.
            If Not responseMainPart Is Nothing AndAlso responseMainPart.ServerReturnedNull = False Then
                Try
                    toReturn = GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.ConversationV2.Conversation).FromXmlString(Provider.ConversationV2, responseMainPart.ToString)
                Catch ex As Exception
                    Try
                        Dim feedBackMessage As String = String.Format("13447401: Exception in process of handle responce" & vbCrLf & "LoadByParentAndPaging wrong MainPartOfResponse: recordId: {0}, tableId: {1}", recordId.ToString, CInt(tableId).ToString) & vbCrLf & Environment.StackTrace
                        Dim exToLog As New Exception(feedBackMessage, ex)
                        GartaNia.Fundamentals.Model.Log.LogException.LogFromServer(Provider, exToLog, True)
                        ' Info is created here only when none came from the feedback part or from
                        ' the caller, so the parse error text reaches the caller without
                        ' overwriting info sent by the server.
                        If conversationLoadingInfo Is Nothing Then
                            conversationLoadingInfo = New Model.ConversationV2.ConversationLoadingInfo(WebServiceProvider)
                            conversationLoadingInfo.FeedBackMessage = feedBackMessage
                        End If
                    Catch exInCatch As Exception
                    End Try
                End Try
            End If
            Return toReturn
        End Function

    End Class

End Namespace
