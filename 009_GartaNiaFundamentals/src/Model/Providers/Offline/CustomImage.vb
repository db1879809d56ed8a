' Offline store for custom images, kept as a Shared in-memory list that is backed by an XML cache
' file. The list is loaded lazily from that file the first time it is read, and Save and Delete
' then edit it in place. After each change, UpdateOffline writes the whole list back to the file.
' Because the list is Shared, every instance of this class sees and changes the same images.
Imports System.ComponentModel
Imports System.IO
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Offline
    Public Class CustomImage

        Inherits Fundamentals.Model.Providers.CustomImage

        Private Const OFFLINE_FILE_NAME As String = "CustomImage.xml"
        Private Const ROOT_NODE_NAME As String = "CustomImages"

        ''' <summary>
        ''' Shared across all instances and filled by CustomImageList on first read; Nothing means
        ''' it has not been loaded yet.
        ''' </summary>
        Private Shared _CustomImageList As GartaNiaObjectList(Of Fundamentals.Model.CustomImage)

#Region "Private Properties"
        Private ReadOnly Property OfflineProvider As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Constructor"

        Public Sub New(provider As Fundamentals.Model.Providers.Offline.Provider)
            MyBase.new(provider)
        End Sub

#End Region

#Region "Parameters, Properties and Constants"

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, OFFLINE_FILE_NAME)
            End Get
        End Property

        ''' <summary>
        ''' If list object is empty (set to nothing) then CustomImageList should be loaded from offline storage
        ''' </summary>
        Private ReadOnly Property CustomImageList As GartaNiaObjectList(Of Fundamentals.Model.CustomImage)
            Get
                ' Any error while reading or parsing the cache file is swallowed. The getter then
                ' falls back to an empty list, so it never returns Nothing.
                If _CustomImageList Is Nothing Then
                    'If list is empty then try to refill list from offline storage
                    Try
                        If IsOfflineExists() Then
                            Dim _NetworkObjectsString As String = LoadXmlString()
                            If _NetworkObjectsString IsNot Nothing AndAlso String.IsNullOrEmpty(_NetworkObjectsString) = False Then
                                _CustomImageList = GartaNiaObjectList(Of Fundamentals.Model.CustomImage).FromXmlString(OfflineProvider.CustomImage, _NetworkObjectsString)
                            End If
                        End If
                    Catch

                    End Try

                    'Create empty list if above did not work
                    If _CustomImageList Is Nothing Then
                        _CustomImageList = New GartaNiaObjectList(Of Fundamentals.Model.CustomImage)
                    End If
                End If

                Return _CustomImageList
            End Get
        End Property

#End Region

#Region "Functions"
        Public Sub UpdateOffline()
            ' The version passed with the file is the current UTC time as an OLE Automation date,
            ' a Double that grows over time.
            Dim _OfflineDatabaseVersion As Double = DateTime.UtcNow.ToOADate()

            If CustomImageList IsNot Nothing Then
                ' Rewrites the whole file from the current list rather than appending a change.
                ProviderBaseClass.SaveOfflineFile(OfflineStoragePath, CustomImageList.ToXmlString(), _OfflineDatabaseVersion)
            Else
                ProviderBaseClass.SaveOfflineFile(OfflineStoragePath, "", _OfflineDatabaseVersion)
            End If
        End Sub

#End Region

#Region "Methods"
        Public Overrides Sub Delete(ByVal customImageId As Integer)
            If CustomImageList IsNot Nothing AndAlso CustomImageList.Count > 0 Then
                ' Walks backwards and stops at the first match, so only one entry with that id is
                ' removed. UpdateOffline still runs when nothing matched.
                For i As Integer = CustomImageList.Count - 1 To 0 Step -1
                    If CustomImageList.Item(i).CustomImageId = customImageId Then
                        CustomImageList.RemoveAt(i)
                        Exit For
                    End If
                Next
            End If

            UpdateOffline()
        End Sub

        Public Overrides Function Save(customImage As Fundamentals.Model.CustomImage) As Integer
            ' Every path returns Nothing, which is 0 for an Integer. A missing image or an id of 0
            ' is ignored.
            If customImage Is Nothing OrElse customImage.CustomImageId = 0 Then
                Return Nothing
            Else
                ' Adds the image only if its id is not already in the list. An existing entry is
                ' not replaced, so a changed image with a known id leaves the list and the file
                ' unchanged.
                If CustomImageList.Where(Function(o) o.CustomImageId = customImage.CustomImageId).Count = 0 Then
                    CustomImageList.Add(customImage)

                    UpdateOffline()
                End If

                Return Nothing
            End If
        End Function

        Public Overrides Function LoadById(ByVal customImageId As Integer) As Fundamentals.Model.CustomImage
            ' Reading the list may trigger the first load from the cache file.
            Return CustomImageList.Where(Function(o) o.CustomImageId = customImageId).FirstOrDefault
        End Function
#End Region
    End Class
End Namespace
