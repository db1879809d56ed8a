' Serves document formats offline from a cached XML file and sends changes to the shared online
' provider. LoadAll reads the cache when it exists and asks the online provider otherwise. Save
' and Delete clear the cache around the online call. Delete does nothing at all when no online
' provider is set, while LoadById and InUse always throw.
Namespace Model.Providers.Offline
    Public Class DocumentFormat
        Inherits Providers.DocumentFormat

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to the offline Provider type; DirectCast throws
        ''' InvalidCastException for any other type.
        ''' </summary>
        Private Shadows ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "documentFormat.xml")
            End Get
        End Property

        Public Overrides Sub Delete(documentFormatId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.DocumentFormat.Delete(documentFormatId)
                ' Cleared only after the online delete returns; with no online provider neither
                ' step runs and no exception is raised.
                ClearCashe()
            End If
        End Sub

        Public Overrides Function LoadAll(loadExtensions As Boolean) As GartaNiaObjectList(Of Model.DocumentFormat)
            ' loadExtensions only reaches the online call; cached formats come back exactly as
            ' stored in the file, and an existing but empty file gives Nothing.
            If IsOfflineExists() Then
                Dim xml As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xml) Then
                    Return GartaNiaObjectList(Of Model.DocumentFormat).FromXmlString(OfflineProvider.DocumentFormat, xml)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.DocumentFormat.LoadAll(loadExtensions)
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(documentFormatId As Integer) As Model.DocumentFormat
            Throw New NotImplementedException
        End Function

        Public Overrides Function Save(documentFormat As Model.DocumentFormat) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Cleared before the online save, so the cache is gone even if the save throws.
                ClearCashe()

                Return SharedOnlineProvider.DocumentFormat.Save(documentFormat)
            End If
        End Function

        Public Overrides Function InUse(extension As String) As Boolean
            Throw New NotImplementedException
        End Function

        Public Overrides Function ChekName(documentFormatId As Integer, extension As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                ' Only the online provider can answer; offline, the call throws.
                Return SharedOnlineProvider.DocumentFormat.ChekName(documentFormatId, extension)
            Else
                Throw New NotImplementedException
            End If
        End Function
    End Class
End Namespace
