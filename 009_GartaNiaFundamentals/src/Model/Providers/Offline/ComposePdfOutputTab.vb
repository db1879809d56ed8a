' Offline provider for PDF output tabs. Reads come from a cached XML file when present, otherwise
' from the shared online provider. Saving, deleting, name checks and both SaveSorting overloads
' are forwarded online, or throw NotImplementedException when no online provider exists. Save and
' Delete also call ClearCashe, and so does each SaveSorting. LoadAll sorts its result by Sorting,
' and LoadById filters that sorted list.
Imports System.IO

Namespace Model.Providers.Offline
    Public Class ComposePdfOutputTab
        Inherits Providers.ComposePdfOutputTab

#Region "Constructor"

        Public Sub New(ByVal provider As Offline.Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Private Properties"
        Private ReadOnly Property OfflineProvider As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Public Properties"

        ''' <summary>
        ''' Cache file name read by IsOfflineExists and LoadXmlString.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "composePdfOutputTab.xml")
            End Get
        End Property

#End Region

#Region "Methods"

        Public Overrides Function Save(ByVal composePdfOutputTab As Fundamentals.Model.ComposePdfOutputTab) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Cache is cleared before the online save, so it is cleared even if the save
                ' throws.
                ClearCashe()
                Return SharedOnlineProvider.ComposePdfOutputTab.Save(composePdfOutputTab)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal composePdfOutputTabId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ComposePdfOutputTab.Delete(composePdfOutputTabId)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function CheckName(ByVal composePdfOutputTabId As Integer, ByVal name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.ComposePdfOutputTab.CheckName(composePdfOutputTabId, name)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        ''' <summary>
        ''' Stores one tab's sort position online and then calls ClearCashe so the new order is not
        ''' read from the old file.
        ''' </summary>
        Public Overrides Sub SaveSorting(ByVal composePdfOutputTabId As Integer, ByVal sorting As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ComposePdfOutputTab.SaveSorting(composePdfOutputTabId, sorting)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveSorting method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' List overload that saves the sort order of many tabs in a single online call, then calls
        ''' ClearCashe.
        ''' </summary>
        Public Overrides Sub SaveSorting(ByVal list As GartaNiaObjectList(Of Fundamentals.Model.ComposePdfOutputTab))
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ComposePdfOutputTab.SaveSorting(list)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveSorting method for this object type")
            End If
        End Sub

        ''' <summary>
        ''' Filters the sorted LoadAll result and returns the first matching id, or Nothing.
        ''' </summary>
        Public Overrides Function LoadById(ByVal composePdfOutputTabId As Integer) As Fundamentals.Model.ComposePdfOutputTab
            Dim _AllList As GartaNiaObjectList(Of Fundamentals.Model.ComposePdfOutputTab) = LoadAll()
            If _AllList IsNot Nothing Then
                Return _AllList.Where(Function(t) t.ComposePdfOutputTabId = composePdfOutputTabId).FirstOrDefault()
            Else
                Return Nothing
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.ComposePdfOutputTab)
            ' Left unassigned, so it stays Nothing when the cache file is empty or no source is
            ' available.
            Dim _AllList As GartaNiaObjectList(Of Fundamentals.Model.ComposePdfOutputTab)
            ' An existing but empty cache file does not fall back to the online provider; the
            ' method then returns Nothing.
            If IsOfflineExists() Then
                Dim _AllString As String = LoadXmlString()
                If Not String.IsNullOrEmpty(_AllString) Then
                    _AllList = GartaNiaObjectList(Of Fundamentals.Model.ComposePdfOutputTab).FromXmlString(OfflineProvider.ComposePdfOutputTab, _AllString)
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                _AllList = SharedOnlineProvider.ComposePdfOutputTab.LoadAll()
            End If

            If _AllList IsNot Nothing Then
                ' The ascending sort on the Sorting property applies to both sources. For example,
                ' tabs with Sorting 3, 1, 2 come back as 1, 2, 3.
                _AllList.Sort("Sorting", System.ComponentModel.ListSortDirection.Ascending)
            End If

            Return _AllList
        End Function

#End Region

    End Class

End Namespace
