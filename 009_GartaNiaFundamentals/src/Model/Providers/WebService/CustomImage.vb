' Stores and fetches custom images through the server and keeps the shared offline provider in
' step with it. Delete removes the server copy first and then the cached one. Save and LoadById
' write what the server confirmed or returned into the offline provider. LoadById reads the cache
' first and asks the server only on a miss.
Imports GartaNia.Fundamentals.Model.Providers.WebService
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Webservice

    Public Class CustomImage
        Inherits GartaNia.Fundamentals.Model.Providers.CustomImage

        Sub New(provider As GartaNia.Fundamentals.Model.Providers.WebService.Provider)
            MyBase.New(provider)
        End Sub

        Public ReadOnly Property WebServiceProvider As GartaNia.Fundamentals.Model.Providers.WebService.Provider
            Get
                Return Provider
            End Get
        End Property


        Public Overrides Sub Delete(customImageId As Integer)
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("customImageId", customImageId)

            WebServiceProvider.Execute(Job.CustomImage_Command_Delete, request)

            ' The cache entry is removed only after the server call has returned.
            If CacheExists Then
                SharedOfflineProvider.CustomImage.Delete(customImageId)
            End If
        End Sub


        Public Overrides Function Save(customImage As Model.CustomImage) As Integer
            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("customImage", customImage.ToXmlString)

            Dim response = WebServiceProvider.Execute(Job.CustomImage_Command_Save, request)

            ' Returning Nothing from an Integer function yields 0, the same value that the id
            ' check below skips.
            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim id As Integer = response.ToString

            ' Only a positive id is cached, and this check tests SharedOfflineProvider directly
            ' rather than CacheExists.
            If id > 0 AndAlso SharedOfflineProvider IsNot Nothing Then
                ' The server id is written into the caller's object so that the cached copy
                ' carries it.
                customImage.CustomImageId = id
                SharedOfflineProvider.CustomImage.Save(customImage)
            End If

            Return id
        End Function


        Public Overrides Function LoadById(customImageId As Integer) As Model.CustomImage
            If CacheExists Then
                Dim sharedCustomImage = SharedOfflineProvider.CustomImage.LoadById(customImageId)
                ' A cache miss falls through to the server instead of returning Nothing.
                If sharedCustomImage IsNot Nothing Then
                    Return sharedCustomImage
                End If
            End If

            Dim request As New GartaNia.Fundamentals.Model.Providers.WebService.Provider.Request
            request.Parameters.Add("customImageId", customImageId)

            Dim response = WebServiceProvider.Execute(Job.CustomImage_Command_LoadById, request)

            If response.ServerReturnedNull Then
                Return Nothing
            End If

            Dim customImage = Model.CustomImage.FromXml(Provider, response.ToXmlElement)

            ' The image fetched from the server is saved into the offline provider so the next
            ' LoadById can be answered from the cache.
            If customImage IsNot Nothing AndAlso SharedOfflineProvider IsNot Nothing Then
                SharedOfflineProvider.CustomImage.Save(customImage)
            End If

            Return customImage
        End Function
    End Class
End Namespace
