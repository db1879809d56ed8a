' Moves image rule saves, deletes and loads between the client model and the web service. Reads
' are the exception, because when the base class reports CacheExists, LoadAll and LoadById are
' answered by SharedOfflineProvider without a network call. Without a cache, LoadById has no
' request of its own and reuses LoadAll, so every single lookup downloads the whole rule list.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ImageMetadata

Namespace Model.Providers.WebService
    Public Class ImageRule
        Inherits GartaNia.Fundamentals.Model.Providers.ImageMetadata.ImageRule

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property WebServiceProvider() As WebService.Provider
            Get
                Return CType(Provider, WebService.Provider)
            End Get
        End Property

        ''' <summary>
        ''' insert/update
        ''' </summary>
        ''' <param name="imageRule"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function Save(ByVal imageRule As Model.ImageMetadata.ImageRule) As Integer
            Dim request As New WebService.Provider.Request
            ' The rule is serialized to XML, and the integer the service returns (parsed with
            ' CInt) is handed back, or 0 when the server sends null.
            request.Parameters.Add("imageRule", imageRule.ToXmlString)
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.ImageRule_Save, request)
            If resp.ServerReturnedNull Then
                Return 0
            Else
                Return CInt(resp.ToString)
            End If
        End Function

        ''' <summary>
        ''' insert/update
        ''' </summary>
        ''' <param name="imageRules"></param>
        ''' <remarks></remarks>
        Public Overrides Sub SaveList(ByVal imageRules As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule))
            ' A Nothing list is silently skipped and no request is made; an empty list is still
            ' sent.
            If imageRules IsNot Nothing Then
                Dim request As New WebService.Provider.Request
                ' The whole list is sent as one XML string in a single request, not one call per
                ' rule.
                request.Parameters.Add("imageRules", imageRules.ToXmlString)
                WebServiceProvider.Execute(Job.ImageRule_Save_List, request)
            End If
        End Sub

        ''' <summary>
        ''' delete
        ''' </summary>
        ''' <param name="imageRuleId"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Delete(ByVal imageRuleId As Integer)
            Dim request As New WebService.Provider.Request
            request.Parameters.Add("imageRuleId", imageRuleId)
            ' resp is assigned but never read, so a delete returns no result to the caller.
            Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.ImageRule_Delete, request)
        End Sub

        ''' <summary>
        ''' Get all ImageRUles 
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.ImageMetadata.ImageRule)
            ' With a cache present, the offline provider is the only source, and changes saved
            ' through the service since the cache was filled are not fetched here.
            If Me.CacheExists Then
                Return SharedOfflineProvider.ImageRule.LoadAll
            Else
                Dim request As New WebService.Provider.Request
                Dim resp As WebService.Provider.Response = WebServiceProvider.Execute(Job.ImageRule_LoadAll, request)
                If resp.ServerReturnedNull Then
                    Return Nothing
                End If
                Dim imageRules As New GartaNiaObjectList(Of Model.ImageMetadata.ImageRule)
                ' Provider.ImageRule is passed in as the provider each parsed rule is bound to.
                Return GartaNiaObjectList(Of Model.ImageMetadata.ImageRule).FromXmlString(Me.Provider.ImageRule, resp.ToString)
            End If
        End Function

        Public Overrides Function LoadById(imageRuleId As Integer) As Model.ImageMetadata.ImageRule
            ' The same cache check as LoadAll, so cached and uncached lookups can give different
            ' answers for the same id.
            If Me.CacheExists Then
                Return SharedOfflineProvider.ImageRule.LoadById(imageRuleId)
            Else
                ' Without a cache, LoadAll is called, which makes a full Job.ImageRule_LoadAll
                ' round trip for every lookup.
                Dim imageRules = Me.LoadAll
                ' A null or empty list returns Nothing; otherwise the list is filtered in memory
                ' and the first match, or Nothing, is returned.
                If imageRules IsNot Nothing AndAlso imageRules.Count > 0 Then
                    Return imageRules.Where(Function(o) o.ImageMetadataType = imageRuleId).FirstOrDefault
                Else
                    Return Nothing
                End If

            End If
        End Function
    End Class

End Namespace
