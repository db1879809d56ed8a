' Provides file types for the offline provider. LoadAll parses fileType.xml from the cache storage
' folder, or asks the shared online provider when no offline copy exists, and LoadAllAllowed and
' LoadById filter or search its result. Name and usage checks, saves, copies, deletes and
' archiving updates are delegated to the online provider, and they throw NotImplementedException
' without one. Each write method calls ClearCashe. A NullReferenceException while parsing in
' LoadAll also triggers ClearCashe, followed by another LoadAll.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Security
Imports System.IO

Namespace Model.Providers.Offline

    Public Class FileType
        Inherits Providers.FileType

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
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "fileType.xml")
            End Get
        End Property

        ''' <summary>
        ''' Checks the name of the file type.
        ''' </summary>
        ''' <param name="fileTypeId">The FileTypeId.</param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        Public Overrides Function CheckName(ByVal fileTypeId As Integer, ByVal name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileType.CheckName(fileTypeId, name)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal fileTypeId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.FileType.Delete(fileTypeId)
                ' ClearCashe runs after the online delete, unlike Save, Copy and
                ' UpdateArchivingActionForExistedItems, which call it before going online.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(ByVal fileTypeId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileType.InUse(fileTypeId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(ByVal fileType As Model.FileType) As Dictionary(Of String, Integer)
            If SharedOnlineProvider IsNot Nothing Then
                ClearCashe()
                ' The returned dictionary is whatever the online save produces; nothing offline is
                ' written here.
                Return SharedOnlineProvider.FileType.Save(fileType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function Copy(ByVal originalFileTypeId As Integer, ByVal newName As String) As Model.FileType
            If SharedOnlineProvider IsNot Nothing Then
                ClearCashe()
                ' The copy is made online from originalFileTypeId under newName, and the new file
                ' type is returned from there.
                Return SharedOnlineProvider.FileType.Copy(originalFileTypeId, newName)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Copy method for this object type")
            End If
        End Function

        Public Overrides Sub UpdateArchivingActionForExistedItems(ByVal fileTypeId As Integer, ByVal archivingAction As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                ClearCashe()
                ' Applied online to the existing items of fileTypeId; archivingAction is forwarded
                ' as a plain Integer.
                SharedOnlineProvider.FileType.UpdateArchivingActionForExistedItems(fileTypeId, archivingAction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call UpdateArchivingActionForExistedItems method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Model.FileType)
            If IsOfflineExists() Then
                Dim xmlString = LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then
                    Try
                        Return GartaNiaObjectList(Of Model.FileType).FromXmlString(OfflineProvider.FileType, xmlString)
                    Catch ex As NullReferenceException
                        ClearCashe()
                        Return LoadAll()
                    End Try
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.FileType.LoadAll()
            End If
            ' Reached when the offline copy exists but its XML is empty, or when there is neither
            ' an offline copy nor an online provider.
            Return Nothing
        End Function

        Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of Model.FileType)
            Dim fileTypeList As GartaNiaObjectList(Of Model.FileType) = LoadAll()
            ' Permissions are applied only when Model.FileType.ArePermissionsAllowed returns True;
            ' otherwise the full list is returned unfiltered.
            If fileTypeList IsNot Nothing AndAlso Model.FileType.ArePermissionsAllowed() Then
                For i = fileTypeList.Count - 1 To 0 Step -1
                    ' The backward loop keeps RemoveAt from skipping entries. For types at indexes
                    ' 0 to 2 where only index 0 lacks permission, the other two remain.
                    If Not fileTypeList(i).HasPermission Then fileTypeList.RemoveAt(i)
                Next
            End If
            Return fileTypeList
        End Function

        Public Overrides Function LoadById(ByVal fileTypeId As Integer) As Model.FileType
            Dim fileTypeList As GartaNiaObjectList(Of Model.FileType) = LoadAll()
            ' Returns the first match in list order, found by running the Where filter twice; a
            ' missing id or no list returns Nothing.
            If fileTypeList IsNot Nothing AndAlso fileTypeList.Where(Function(t) t.FileTypeId = fileTypeId).Count <> 0 Then Return fileTypeList.Where(Function(t) t.FileTypeId = fileTypeId).First
            Return Nothing
        End Function

    End Class
End Namespace
