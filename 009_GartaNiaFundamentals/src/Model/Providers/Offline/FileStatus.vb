' Provides file statuses for the offline provider. Reads come from fileStatus.xml in the cache
' storage folder through LoadAll, and every filtering and lookup method starts from that list.
' Writes and the name and usage checks go straight to the shared online provider, and they throw
' NotImplementedException when there is none. Each write also calls ClearCashe, either before or
' after the online call depending on the method.
Imports System.IO
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline

    Public Class FileStatus
        Inherits Providers.FileStatus

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get current provider
        ''' </summary>
        ''' <value>The provider.</value>
        Private ReadOnly Property OfflineProvider() As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "fileStatus.xml")
            End Get
        End Property

        ''' <summary>
        ''' Checks the name of the file status.
        ''' </summary>
        ''' <param name="fileStatusId">The file status id.</param>
        ''' <param name="status">The file status.</param>
        ''' <returns></returns>
        Public Overrides Function CheckName(ByVal fileStatusId As Integer, ByVal status As String) As Boolean
            ' CheckName is answered only by the online provider; the cached list is never
            ' consulted.
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileStatus.CheckName(fileStatusId, status)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal fileStatusId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.FileStatus.Delete(fileStatusId)
                ' ClearCashe runs only after the online delete returns, so it is skipped if that
                ' call throws.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(ByVal fileStatusId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileStatus.InUse(fileStatusId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(ByVal fileStatus As Model.FileStatus) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Here ClearCashe runs before the online save, so it happens even when the save
                ' throws; the returned id comes from the online provider.
                ClearCashe()
                Return SharedOnlineProvider.FileStatus.Save(fileStatus)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Sub ResetUniqueStatus(ByVal fileStatusPropertyId As Enums.FileStatusProperty)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.FileStatus.ResetUniqueStatus(fileStatusPropertyId)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call ResetUniqueStatus method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileStatus)
            If IsOfflineExists() Then
                Dim xmlString = LoadXmlString()
                ' An existing but empty offline copy returns Nothing rather than falling back
                ' online, because the online branch is an ElseIf.
                If Not String.IsNullOrEmpty(xmlString) Then Return GartaNiaObjectList(Of Model.FileStatus).FromXmlString(OfflineProvider.FileStatus, xmlString)
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileStatus.LoadAll()
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadAllShownInFilters() As GartaNiaObjectList(Of Model.FileStatus)
            Dim fileStatusList = LoadAll()
            If fileStatusList IsNot Nothing Then
                ' Walks backwards so that RemoveAt does not shift entries not yet visited. For
                ' three statuses with only index 1 hidden, i=2 stays, i=1 is removed and i=0
                ' stays, leaving two.
                For i = fileStatusList.Count - 1 To 0 Step -1
                    If Not fileStatusList(i).IsShownInFilter Then
                        fileStatusList.RemoveAt(i)
                    End If
                Next
            End If
            Return fileStatusList
        End Function

        Public Overrides Function LoadAvailableStatusList(ByVal fileStatusId As Integer, ByVal fileTypeId As Integer, ByVal fileId As Integer) As GartaNiaObjectList(Of Model.FileStatus)
            Dim fileStatusList As GartaNiaObjectList(Of Model.FileStatus) = LoadAll()

            If fileStatusList IsNot Nothing Then
                For i = fileStatusList.Count - 1 To 0 Step -1
                    ' An unavailable status survives only if its id equals fileStatusId. With
                    ' fileStatusId = 5, an unavailable status 5 is kept and an unavailable status
                    ' 7 is removed; available statuses are always kept.
                    If Not fileStatusList(i).IsAvailable AndAlso fileStatusList(i).FileStatusId <> fileStatusId Then
                        fileStatusList.RemoveAt(i)
                    End If
                Next
            End If

            Return fileStatusList
        End Function

        Public Overrides Function LoadById(ByVal fileStatusId As Integer) As Model.FileStatus
            Dim fileStatusList As GartaNiaObjectList(Of Model.FileStatus) = LoadAll()
            ' The Where filter runs twice, once to test for a match and once to take it. With
            ' duplicate ids the first in list order is returned, and a missing id or no list gives
            ' Nothing.
            If fileStatusList IsNot Nothing AndAlso fileStatusList.Where(Function(t) t.FileStatusId = fileStatusId).Count <> 0 Then Return fileStatusList.Where(Function(t) t.FileStatusId = fileStatusId).First
            Return Nothing
        End Function

        Public Overrides Function LoadByFileTypeId(ByVal fileTypeId As Integer) As GartaNiaObjectList(Of Model.FileStatus)
            ' Always throws; there is no offline lookup by file type.
            Throw New NotImplementedException("LoadByFileTypeId")
        End Function

        Public Overrides Function FileStatusWithActivenativeStatusExists() As Boolean
            Dim result As Boolean = False

            Dim fileStatusList = LoadAll()
            If fileStatusList IsNot Nothing Then
                ' True when at least one status in the list has NativeStatus Active; when there is
                ' no list, the result stays False.
                result = fileStatusList.Where(Function(o) o.NativeStatus = FileStatusNativeStatus.Active).Count > 0
            End If

            Return result
        End Function

    End Class

End Namespace
