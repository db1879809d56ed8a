' Serves explorer views from an offline XML cache when one exists, and otherwise from
' SharedOnlineProvider. LoadAll is the only read that looks at the cache. LoadById and
' LoadByNodeType build on it, filtering the list and stripping column data in memory. Save and
' Delete call ClearCashe before going online. Name checks, usage checks and LoadByType are online
' only and throw NotImplementedException when no online provider is attached.
Imports GartaNia.Fundamentals.Enums


Namespace Model.Providers.Offline
    Public Class ExplorerView
        Inherits GartaNia.Fundamentals.Model.Providers.Explorers.ExplorerView

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return DirectCast(Me.Provider, Provider)
            End Get
        End Property

        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                ' The cache file is explorerView.xml inside the offline provider's CacheStorage
                ' folder; Path.Combine adds the separator only when the folder path lacks one.
                Return System.IO.Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "explorerView.xml")
            End Get
        End Property

        Public Overrides Function CheckName(explorerViewId As Integer, name As String) As Boolean
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerView.CheckName(explorerViewId, name)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
        End Function

        Public Overrides Sub Delete(explorerViewId As Integer)
            If Not Me.SharedOnlineProvider Is Nothing Then
                ' ClearCashe runs before the online delete, so it has already taken effect if the
                ' online call then throws.
                Me.ClearCashe()
                Me.SharedOnlineProvider.ExplorerView.Delete(explorerViewId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function Save(explorerView As Model.Explorers.ExplorerView, logAsCopy As Boolean) As Integer
            If Not Me.SharedOnlineProvider Is Nothing Then
                ' As in Delete, ClearCashe comes first; the returned id is whatever the online
                ' provider assigns.
                Me.ClearCashe()
                Return Me.SharedOnlineProvider.ExplorerView.Save(explorerView, logAsCopy)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
        End Function

        Public Overrides Function LoadAll(Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            ' An existing cache file wins outright. loadColumnData is not applied on this branch,
            ' and an empty file returns Nothing rather than falling back to the online provider.
            If Me.IsOfflineExists() Then
                Dim xmlString = Me.LoadXmlString()
                If Not String.IsNullOrEmpty(xmlString) Then
                    ' Items are parsed with the offline Provider's ExplorerView as their provider
                    ' argument, not the online one.
                    Return GartaNiaObjectList(Of Model.Explorers.ExplorerView).FromXmlString(Me.OfflineProvider.ExplorerView, xmlString)
                End If
            Else
                If Not Me.SharedOnlineProvider Is Nothing Then
                    Return Me.SharedOnlineProvider.ExplorerView.LoadAll(loadColumnData)
                End If
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(explorerViewId As Integer, loadColumnData As Boolean) As Model.Explorers.ExplorerView
            ' Loads the whole list and scans it; there is no indexed lookup, so the cost grows
            ' with the number of cached views.
            Dim explorerViewList = Me.LoadAll(loadColumnData)
            If (Not explorerViewList Is Nothing) Then
                ' Scans from the end, so with duplicate ids the last entry wins: ids [5, 7, 5]
                ' searched for 5 return index 2.
                For i = explorerViewList.Count - 1 To 0 Step -1
                    If explorerViewList(i).ExplorerViewId = explorerViewId Then
                        Dim result = explorerViewList(i)
                        ' Columns are cleared here because the cache branch of LoadAll does not
                        ' act on loadColumnData.
                        If loadColumnData = False AndAlso result IsNot Nothing AndAlso result.Columns IsNot Nothing Then
                            result.Columns = Nothing
                        End If
                        Return result
                    End If
                Next
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadByNodeType(type As Model.Explorers.ExplorerView.ExplorerViewType, nodeType As Enums.NodeType, checkPermissions As Boolean, loadColumnData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            Dim collection = Me.LoadAll(loadColumnData)
            If Not collection Is Nothing Then
                ' Iterates backwards so that RemoveAt(i) only shifts items already visited; a
                ' forward loop would skip the element after each removal.
                For i = collection.Count - 1 To 0 Step -1
                    ' A view of another type is removed first; checkPermissions only matters for
                    ' views of the requested type.
                    If collection(i).Type <> type Then
                        collection.RemoveAt(i)
                    ElseIf checkPermissions AndAlso Not collection(i).HasPermissions Then
                        collection.RemoveAt(i)
                    Else
                        ' nodeType holds one value, so at most one of these Allow checks can
                        ' remove the current item, and node types not listed keep every remaining
                        ' view. Example: for File, a view survives only when AllowOnFile is True.
                        If nodeType = Enums.NodeType.OU AndAlso Not collection(i).AllowOnOU Then
                            collection.RemoveAt(i)
                        End If

                        If nodeType = Enums.NodeType.OUFolder AndAlso Not collection(i).AllowOnOUFolder Then
                            collection.RemoveAt(i)
                        End If

                        If nodeType = Enums.NodeType.File AndAlso Not collection(i).AllowOnFile Then
                            collection.RemoveAt(i)
                        End If

                        If nodeType = Enums.NodeType.FileFolder AndAlso Not collection(i).AllowOnFileFolder Then
                            collection.RemoveAt(i)
                        End If

                        If nodeType = Enums.NodeType.ContactRelatedFilesAndDocuments AndAlso Not collection(i).AllowOnRelatedFileAndDocumentsOnAddressBook Then
                            collection.RemoveAt(i)
                        End If

                        If nodeType = Enums.NodeType.Search AndAlso Not collection(i).AllowOnSearch Then
                            collection.RemoveAt(i)
                        End If
                    End If
                Next
            End If

            ' Strips Columns from every surviving view when column data was not requested, again
            ' because the cache branch of LoadAll ignores loadColumnData.
            If loadColumnData = False AndAlso collection IsNot Nothing AndAlso collection.Count > 0 Then
                For Each item In collection
                    If item IsNot Nothing AndAlso item.Columns IsNot Nothing Then
                        item.Columns = Nothing
                    End If
                Next
            End If
            ' Returns Nothing when LoadAll does; otherwise returns the same list object LoadAll
            ' produced, now filtered in place.
            Return collection
        End Function

        Public Overrides Function LoadByType(type As Model.Explorers.ExplorerView.ExplorerViewType, checkPermissions As Boolean, loadShared As Boolean, loadColumnData As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerView.LoadByType(type, checkPermissions, loadShared, loadColumnData)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call LoadByType method for this object type")
        End Function

        Public Overrides Function IsInUse(explorerViewId As Integer) As Boolean
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerView.IsInUse(explorerViewId)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call IsInUse method for this object type")
        End Function

        Public Overrides Function IsUsedByNodes(explorerViewId As Integer, nodeTypeId As Integer) As Boolean
            If Not Me.SharedOnlineProvider Is Nothing Then
                Return Me.SharedOnlineProvider.ExplorerView.IsUsedByNodes(explorerViewId, nodeTypeId)
            End If

            Throw New NotImplementedException("Offline provider shouldn't call IsUsedByNodes method for this object type")
        End Function

        Public Overrides Function LoadByNodeTypeWithoutColumnData(type As Model.Explorers.ExplorerView.ExplorerViewType, nodeType As Enums.NodeType, checkPermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerView)
            ' Always throws, even with an online provider attached. LoadByNodeType with
            ' loadColumnData False yields views with their Columns cleared.
            Throw New NotImplementedException("Offline provider shouldn't call LoadByNodeTypeWithoutColumnData method for this object type")
        End Function
    End Class
End Namespace
