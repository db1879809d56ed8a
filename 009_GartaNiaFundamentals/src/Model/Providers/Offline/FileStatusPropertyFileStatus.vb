' Provides the links between file status properties and file statuses for the offline provider.
' Reads start from LoadAll, which parses fileStatusPropertyFileStatus.xml from the cache storage
' folder, or asks the shared online provider when no offline copy exists. Load,
' LoadByFileStatusPropertyId and LoadByFileStatus then match or filter that list by status id,
' property id or both. Usage checks and writes go only to the online provider and throw
' NotImplementedException without one. Each write calls ClearCashe after the online call returns.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.IO

Namespace Model.Providers.Offline

    Public Class FileStatusPropertyFileStatus
        Inherits Providers.FileStatusPropertyFileStatus


        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Get current provider
        ''' </summary>
        ''' <value>The provider.</value>
        Private ReadOnly Property OfflineProvider() As Offline.Provider
            Get
                ' The cast fails with InvalidCastException if the provider passed to the
                ' constructor is not an Offline.Provider, and every OfflineProvider use below
                ' depends on it.
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "fileStatusPropertyFileStatus.xml")
            End Get
        End Property

        ''' <summary>
        ''' Gets value which tell does status properties in use for other
        ''' </summary>
        ''' <param name="fileStatusPropertyId">The file status property id.</param>
        ''' <param name="fileStatusId">The file status id.</param>
        ''' <returns></returns>
        Public Overrides Function InUseByOtherFileStatus(ByVal fileStatusPropertyId As Enums.FileStatusProperty, ByVal fileStatusId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                ' The check for use by other statuses is answered only online; the cached links
                ' are not examined.
                Return SharedOnlineProvider.FileStatusPropertyFileStatus.InUseByOtherFileStatus(fileStatusPropertyId, fileStatusId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUseByOtherFileStatus method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Delete existing FileStatusPropertyFileStatus
        ''' </summary>
        ''' <param name="fileStatusPropertyId">The file status property id.</param>
        ''' <param name="fileStatusId">The file status id.</param>
        Public Overrides Sub Delete(ByVal fileStatusPropertyId As Integer, ByVal fileStatusId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.FileStatusPropertyFileStatus.Delete(fileStatusPropertyId, fileStatusId)
                ' ClearCashe follows the online delete, so a delete that throws leaves it
                ' uncalled.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Save a FileStatusPropertyFileStatus
        ''' </summary>
        ''' <param name="FileStatusPropertyId"></param>
        ''' <param name="FileStatusId"></param>
        Public Overrides Sub Save(ByVal FileStatusPropertyId As Integer, ByVal FileStatusId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.FileStatusPropertyFileStatus.Save(FileStatusPropertyId, FileStatusId)
                ' Same order as Delete: the online save runs first, then ClearCashe.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Save the list of FileStatusPropertyFileStatus by file status
        ''' </summary>
        ''' <param name="fileStatusId">The file status id.</param>
        ''' <param name="FileStatusPropertyFileStatusList">The file status property file status list.</param>
        Public Overrides Sub SaveListByFileStatus(ByVal fileStatusId As Integer, ByVal FileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus))
            If SharedOnlineProvider IsNot Nothing Then
                ' The whole list for fileStatusId is handed to the online provider in one call,
                ' and ClearCashe then runs once.
                SharedOnlineProvider.FileStatusPropertyFileStatus.SaveListByFileStatus(fileStatusId, FileStatusPropertyFileStatusList)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveListByFileStatus method for this object type")
            End If
        End Sub
        ''' <summary>
        ''' Load all FileStatusPropertyFileStatus
        ''' </summary>
        ''' <returns></returns>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            If IsOfflineExists() Then
                Dim xmlString = LoadXmlString()
                ' An empty XML string from an existing offline copy yields Nothing; the online
                ' provider is asked only when IsOfflineExists is false.
                If Not String.IsNullOrEmpty(xmlString) Then Return GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus).FromXmlString(OfflineProvider.FileStatusPropertyFileStatus, xmlString)
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileStatusPropertyFileStatus.LoadAll()
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads the specified file status id.
        ''' </summary>
        ''' <param name="FileStatusId">The file status id.</param>
        ''' <param name="fileStatusPropertyId">The file status property id.</param>
        ''' <returns></returns>
        Public Overrides Function Load(ByVal FileStatusId As Integer, ByVal fileStatusPropertyId As Integer) As Model.FileStatusPropertyFileStatus
            Dim fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus) = LoadAll()
            ' Both keys must match, and the enum FileStatusPropertyId is converted with CInt to
            ' compare with the Integer argument. For FileStatusId 3 and property 2, only a link
            ' with status 3 and property value 2 is returned, taking the first such link in list
            ' order; no match gives Nothing.
            If fileStatusPropertyFileStatusList IsNot Nothing AndAlso fileStatusPropertyFileStatusList.Where(Function(t) t.FileStatusId = FileStatusId AndAlso CInt(t.FileStatusPropertyId) = fileStatusPropertyId).Count <> 0 Then Return fileStatusPropertyFileStatusList.Where(Function(t) t.FileStatusId = FileStatusId AndAlso CInt(t.FileStatusPropertyId) = fileStatusPropertyId).First
            Return Nothing
        End Function

        ''' <summary>
        ''' Loads the specified file status property id.
        ''' </summary>
        ''' <param name="fileStatusPropertyId">The file status property id.</param>
        ''' <returns></returns>
        Public Overrides Function LoadByFileStatusPropertyId(ByVal fileStatusPropertyId As Enums.FileStatusProperty) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            Dim fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus) = LoadAll()
            If fileStatusPropertyFileStatusList IsNot Nothing Then
                ' Filters the loaded list in place from the end so that removals don't shift
                ' unvisited indexes. For links with properties A, B, A and A requested, i=2 stays,
                ' i=1 goes and i=0 stays, leaving two.
                For i = fileStatusPropertyFileStatusList.Count - 1 To 0 Step -1
                    If fileStatusPropertyFileStatusList(i).FileStatusPropertyId <> fileStatusPropertyId Then
                        fileStatusPropertyFileStatusList.RemoveAt(i)
                    End If
                Next
            End If

            ' Returns Nothing when LoadAll did, and an empty list when no link has the requested
            ' property.
            Return fileStatusPropertyFileStatusList
        End Function

        ''' <summary>
        ''' Loads the specified file status.
        ''' </summary>
        ''' <param name="FileStatus">The file status.</param>
        ''' <returns></returns>
        Public Overrides Function LoadByFileStatus(ByVal FileStatus As Model.FileStatus) As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus)
            Dim fileStatusPropertyFileStatusList As GartaNiaObjectList(Of Model.FileStatusPropertyFileStatus) = LoadAll()
            If fileStatusPropertyFileStatusList IsNot Nothing Then
                For i = fileStatusPropertyFileStatusList.Count - 1 To 0 Step -1
                    ' FileStatus must not be Nothing once the list has entries, because its
                    ' FileStatusId is read on every pass.
                    If fileStatusPropertyFileStatusList(i).FileStatusId <> FileStatus.FileStatusId Then
                        fileStatusPropertyFileStatusList.RemoveAt(i)
                    End If
                Next
            End If

            ' Only links whose FileStatusId equals that of the given status remain; with no list,
            ' Nothing is returned.
            Return fileStatusPropertyFileStatusList
        End Function

    End Class

End Namespace
