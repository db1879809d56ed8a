' Serves signing messages offline from a signingMessage.xml file in the provider's cache folder,
' or from the shared online provider when no offline data exists. LoadById builds on LoadAll by
' filtering the loaded list. Save, Delete, IsUsed and CheckName work only by forwarding to
' SharedOnlineProvider, and throw NotImplementedException when it is Nothing. Save and Delete also
' call ClearCashe, but at different points around the forwarded call.
Imports GartaNia.Fundamentals.Model.Signing

Namespace Model.Providers.Offline
    Public Class SigningMessage
        Inherits Providers.Signing.SigningMessage

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' This file is under CacheStorage, not the OfflineStorage folder used for settings and
        ''' users.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "signingMessage.xml")
            End Get
        End Property

        Public Overrides Sub Delete(messageId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.SigningMessage.Delete(messageId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
            ' This runs only after the online delete returns. If that call throws, ClearCashe is
            ' skipped.
            ClearCashe()
        End Sub

        Public Overrides Function Save(message As Model.Signing.SigningMessage) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' This runs before forwarding, so it happens even if the online save then throws.
                ClearCashe()
                Return SharedOnlineProvider.SigningMessage.Save(message)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.Signing.SigningMessage)
            If IsOfflineExists() Then
                'load as a xml file with each property using a child node
                Dim contents As String = LoadXmlString()
                Dim result As GartaNiaObjectList(Of Model.Signing.SigningMessage)

                ' When offline data exists but reads as empty, the method falls through to Nothing
                ' and does not try the online provider.
                If Not String.IsNullOrEmpty(contents) Then
                    result = GartaNiaObjectList(Of Model.Signing.SigningMessage).FromXmlString(OfflineProvider.SigningMessage, contents)
                    Return result
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.SigningMessage.LoadAll
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(messageId As Integer) As Model.Signing.SigningMessage
            Dim Messages As GartaNiaObjectList(Of Model.Signing.SigningMessage) = LoadAll()

            ' The list is filtered twice and the first match is returned. For example, if messages
            ' have ids 3, 5 and 5, LoadById(5) returns the first message with id 5. A Nothing list
            ' or no match gives Nothing.
            If Not Messages Is Nothing AndAlso Messages.Where(Function(t) t.MessageId = messageId).Count > 0 Then
                Return Messages.Where(Function(t) t.MessageId = messageId).First
            End If

            Return Nothing
        End Function

        Public Overrides Function IsUsed(id As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.SigningMessage.IsUsed(id)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call IsUsed method for this object type")
            End If
        End Function

        Public Overrides Function CheckName(title As String, messageId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.SigningMessage.CheckName(title, messageId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function
    End Class
End Namespace
