' Serves document extension records offline. Reads come from an XML cache file in the offline
' provider's cache directory, and every write or check is forwarded to the shared online provider.
' LoadAll picks the source: the cache file when it exists, otherwise the online provider. LoadById
' and LoadByExtension both filter the LoadAll result in memory. Save and Delete call ClearCashe
' alongside the online write.
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Offline
    Public Class DocumentExtension
        Inherits Providers.DocumentExtension


        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Views the base Provider as the offline Provider type; DirectCast throws
        ''' InvalidCastException if the base Provider is any other type.
        ''' </summary>
        Private Shadows ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Joins the cache directory's full path with a fixed file name, so each entity type keeps
        ''' its own XML file in the same directory.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentExtension.xml")
            End Get
        End Property

        Public Overrides Function CheckName(documentExtensionId As Integer, extension As String) As Boolean
            ' Checks and writes need the online provider; with none set, each such method here
            ' throws NotImplementedException instead of answering.
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If

            Return SharedOnlineProvider.DocumentExtension.CheckName(documentExtensionId, extension)
        End Function

        Public Overrides Sub Delete(documentExtensionId As Integer)
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If

            SharedOnlineProvider.DocumentExtension.Delete(documentExtensionId)
            ' The cache is cleared only after the online delete returns, so a delete that throws
            ' leaves the cached file in place.
            ClearCashe()
        End Sub

        Public Overrides Function InUse(extension As String) As Boolean
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If

            Return SharedOnlineProvider.DocumentExtension.InUse(extension)
        End Function

        Public Overrides Function Save(documentExtension As Model.DocumentExtension) As Integer
            If SharedOnlineProvider Is Nothing Then
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If

            ' Clearing comes before the online save, so the cache is dropped even when that save
            ' throws.
            ClearCashe()

            Return SharedOnlineProvider.DocumentExtension.Save(documentExtension)
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.DocumentExtension)
            ' The cache file wins whenever it exists, and the online provider is consulted only
            ' when it does not. An existing but empty file therefore yields Nothing rather than an
            ' online lookup.
            If IsOfflineExists() Then
                Dim xml As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xml) Then
                    Return GartaNiaObjectList(Of Model.DocumentExtension).FromXmlString(OfflineProvider.DocumentExtension, xml)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.DocumentExtension.LoadAll
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(documentExtensionId As Integer) As Model.DocumentExtension
            Dim list As GartaNiaObjectList(Of Model.DocumentExtension) = LoadAll()

            If list IsNot Nothing Then
                ' FirstOrDefault gives Nothing when no id matches; with duplicate ids the first in
                ' list order wins.
                Return list.Where(Function(t) t.DocumentExtensionId = documentExtensionId).FirstOrDefault
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadByExtension(extension As String) As Model.DocumentExtension
            Dim list As GartaNiaObjectList(Of Model.DocumentExtension) = LoadAll()

            If list IsNot Nothing Then
                ' Both sides are lowercased, so "DOCX" finds a cached "docx". The extension
                ' argument and each item's Extension must not be Nothing, or ToLower throws.
                Return list.Where(Function(t) t.Extension.ToLower = extension.ToLower).FirstOrDefault
            End If

            Return Nothing
        End Function
    End Class
End Namespace
