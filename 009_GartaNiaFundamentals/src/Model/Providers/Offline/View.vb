' Provides views for the offline provider from View.xml in the cache storage folder, or from the
' shared online provider when no offline copy exists. LoadAll narrows the list by the requested
' TypeLoadAll so that file and document callers see only the views for their table. LoadById
' searches the unfiltered list. ChekName, Delete, InUse and Save go only to the online provider
' and throw NotImplementedException without one; Delete and Save also call ClearCashe.
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Enums
Imports System.IO

Namespace Model.Providers.Offline

    Public Class View
        Inherits Providers.View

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
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "View.xml")
            End Get
        End Property

        ''' <summary>
        ''' Checks the name of the View.
        ''' </summary>
        ''' <param name="viewId">The id of View.</param>
        ''' <param name="name"></param>
        ''' <returns></returns>
        Public Overrides Function ChekName(ByVal viewId As Integer, ByVal name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                ' The name check for viewId and name is answered only by the online provider.
                Return SharedOnlineProvider.View.ChekName(viewId, name)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal viewId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.View.Delete(viewId)
                ' ClearCashe follows the online delete, whereas Save calls it before the online
                ' save.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(ByVal viewId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.View.InUse(viewId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(ByVal view As Model.View) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ClearCashe()
                Return SharedOnlineProvider.View.Save(view)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function LoadAll(ByVal typeLoadAll As Model.View.TypeLoadAll) As GartaNiaObjectList(Of Model.View)
            Dim viewList As GartaNiaObjectList(Of Model.View) = Nothing

            If IsOfflineExists() Then
                Dim xmlString As String = LoadXmlString()
                ' viewList stays Nothing when the XML is empty, and that Nothing is returned below
                ' without trying the online provider.
                If Not String.IsNullOrEmpty(xmlString) Then viewList = GartaNiaObjectList(Of Model.View).FromXmlString(OfflineProvider.View, xmlString)

                If viewList IsNot Nothing Then
                    ' Filtering is by TableId: LoadFile keeps only FileData views and LoadDocument
                    ' keeps only Document views, while any other value, such as LoadAll, returns
                    ' every parsed view. For views with TableIds FileData, Document and FileData,
                    ' LoadFile keeps two and LoadDocument keeps one.
                    Select Case typeLoadAll
                        Case Model.View.TypeLoadAll.LoadFile
                            ' Remove view for documents
                            For i As Integer = viewList.Count - 1 To 0 Step -1
                                If viewList(i).TableId <> TableId.FileData Then viewList.RemoveAt(i)
                            Next

                        Case Model.View.TypeLoadAll.LoadDocument
                            ' Remove view for files
                            For i As Integer = viewList.Count - 1 To 0 Step -1
                                If viewList(i).TableId <> TableId.Document Then viewList.RemoveAt(i)
                            Next

                    End Select
                End If

                Return viewList

            ElseIf SharedOnlineProvider IsNot Nothing Then
                ' Online, the same typeLoadAll is passed on, and no filtering is done here on the
                ' online result.
                Return SharedOnlineProvider.View.LoadAll(typeLoadAll)
            End If
            Return Nothing
        End Function

        Public Overrides Function LoadById(ByVal viewId As Integer) As Model.View
            ' Uses TypeLoadAll.LoadAll so that the offline branch applies no table filter and
            ' views of both kinds can be found. The first match by ViewId is returned, or Nothing.
            Dim viewList As GartaNiaObjectList(Of Model.View) = LoadAll(Model.View.TypeLoadAll.LoadAll)
            If viewList IsNot Nothing AndAlso viewList.Where(Function(t) t.ViewId = viewId).Count <> 0 Then Return viewList.Where(Function(t) t.ViewId = viewId).First
            Return Nothing
        End Function
    End Class
End Namespace
