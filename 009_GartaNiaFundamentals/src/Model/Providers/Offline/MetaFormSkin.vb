' Serves meta-form skins to the offline provider. Apply, name check, delete, usage, save and
' set-default calls go to the shared online provider when one is attached; without one they throw
' NotImplementedException. Reads come from metaFormSkin.xml in the provider's cache storage.
' LoadAll uses that XML when IsOfflineExists reports it and the online LoadAll otherwise. LoadById
' and LoadDefault filter the list LoadAll returns, so each of them reloads the whole set. Delete
' and SetAsDefault call ClearCashe after the online call, while Save calls it before.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Telemetry

Namespace Model.Providers.Offline
    Public Class MetaFormSkin
        Inherits Model.Providers.MetaFormSkin

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' DirectCast throws InvalidCastException if the base Provider is not the offline provider
        ''' type, so this class must be built with an offline Provider.
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Providers.Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                ' The file name is fixed, so every instance built on the same cache directory
                ' resolves to the same file.
                Dim storagePath As String = IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "metaFormSkin.xml")
                Return storagePath
            End Get
        End Property

        Public Overrides Sub ApplyToMetaForms(metaFormIdList As String, metaFormSkinId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.MetaForms_Skin.ApplyToMetaForms(metaFormIdList, metaFormSkinId)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call ApplyToMetaForms method for this object type")
            End If
        End Sub

        Public Overrides Function CheckName(metaFormSkinId As Integer, name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.MetaForms_Skin.CheckName(metaFormSkinId, name)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Function Delete(metaFormId As Integer) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                Dim result As Integer = SharedOnlineProvider.MetaForms_Skin.Delete(metaFormId)
                ' The cache is cleared only after the online delete returns, so if that call
                ' throws, the cache is left as it was.
                ClearCashe()
                Return result
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call Delete method for this object type")
            End If
        End Function

        Public Overrides Function IsUsed(metaFormId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.MetaForms_Skin.IsUsed(metaFormId)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(metaFormSkin As Model.MetaFormSkin) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Clearing comes first here, so the cache is emptied even when the online Save
                ' then throws.
                ClearCashe()

                Return SharedOnlineProvider.MetaForms_Skin.Save(metaFormSkin)
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Sub SetAsDefault(metaFormSkinId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.MetaForms_Skin.SetAsDefault(metaFormSkinId)
                ClearCashe()
            Else
                Throw New NotImplementedException($"Offline provider shouldn't call SetAsDefault method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.MetaFormSkin)
            ' An existing offline file wins over the online provider. If its text is empty, the
            ' method returns Nothing rather than falling back to the online LoadAll, because that
            ' branch is an ElseIf.
            If IsOfflineExists() Then
                Dim xmlString As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xmlString) Then
                    Return GartaNiaObjectList(Of Model.MetaFormSkin).FromXmlString(OfflineProvider.MetaForms_Skin, xmlString)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.MetaForms_Skin.LoadAll()
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadById(metaFormSkinId As Integer) As Model.MetaFormSkin
            Dim list As GartaNiaObjectList(Of Model.MetaFormSkin) = LoadAll()
            If list IsNot Nothing Then
                ' Count() is an Integer used as a condition, so any non-zero count passes and
                ' First returns the earliest match. With two skins sharing an id, only the first
                ' is ever returned.
                If list.Where(Function(t) t.Id = metaFormSkinId).Count() Then
                    Return list.Where(Function(t) t.Id = metaFormSkinId).First()
                End If
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadDefault() As Integer
            Dim metaFormSkins As GartaNiaObjectList(Of Model.MetaFormSkin) = LoadAll()
            If metaFormSkins IsNot Nothing Then
                ' Gives the Id of the first skin flagged IsDefault. If LoadAll gives Nothing, or
                ' none of the skins is flagged, the result is 0; for example, three skins with
                ' none marked default return 0.
                If metaFormSkins.Where(Function(t) t.IsDefault).Count() Then
                    Return metaFormSkins.Where(Function(t) t.IsDefault).First().Id
                End If
            End If
            Return 0
        End Function

    End Class
End Namespace
