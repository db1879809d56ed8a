' Serves subjects offline from a subject.xml file in the provider's cache folder, falling back to
' the shared online provider when no offline data exists. LoadById filters the result of
' LoadAll(True). Save and SaveSubjectListForObject call ClearCashe and then forward to
' SharedOnlineProvider, and throw when it is Nothing. CheckName, Delete, InUse, LoadMatching and
' LoadSubjectListForObject always throw NotImplementedException in this class.
Namespace Model.Providers.Offline
    Public Class Subject
        Inherits Providers.Subject

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' The cache file sits under CacheStorage, next to signingMessage.xml.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return System.IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "subject.xml")
            End Get
        End Property

        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Throw New NotImplementedException("")
        End Function

        Public Overrides Sub Delete(subjectId As Integer)
            Throw New NotImplementedException("")
        End Sub

        Public Overrides Function InUse(subjectId As Integer) As Boolean
            Throw New NotImplementedException("")
        End Function

        Public Overrides Function LoadAll(loadOnlyAllowed As Boolean) As GartaNiaObjectList(Of Model.Subject)
            'load as a xml file with each property using a child node
            If IsOfflineExists() Then
                Dim contents As String = LoadXmlString()
                Dim result As GartaNiaObjectList(Of Model.Subject)

                ' The jump lands on the label inside the Else branch. Empty offline content
                ' therefore returns Nothing and skips the online fallback below.
                If String.IsNullOrEmpty(contents) Then GoTo ReturnNothing

                result = GartaNiaObjectList(Of Model.Subject).FromXmlString(OfflineProvider.Subject, contents)
                Return result
            ElseIf SharedOnlineProvider IsNot Nothing Then
                ' Only this online path uses loadOnlyAllowed. The offline file branch returns
                ' every subject it reads, whatever the flag.
                Return SharedOnlineProvider.Subject.LoadAll(loadOnlyAllowed)
            Else
ReturnNothing:
                Return Nothing
            End If


        End Function

        Public Overrides Function LoadById(subjectId As Integer) As Model.Subject
            ' True limits the online fallback to allowed subjects. When offline data exists, the
            ' flag has no effect.
            Dim Subject As GartaNiaObjectList(Of Model.Subject) = Me.LoadAll(True)

            ' The first subject with a matching SubjectId is returned. A Nothing list or no match
            ' gives Nothing.
            If Not Subject Is Nothing AndAlso Subject.Where(Function(t) t.SubjectId = subjectId).Count > 0 Then
                Return Subject.Where(Function(t) t.SubjectId = subjectId).First
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadMatching(matchSubject As String) As GartaNiaObjectList(Of Model.Subject)
            Throw New NotImplementedException("")
        End Function

        Public Overrides Function LoadSubjectListForObject(recordId As Integer, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Subject)
            Throw New NotImplementedException("")
        End Function

        Public Overrides Function Save(subject As Model.Subject) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' The cache is cleared before the online save, so it is cleared even when that
                ' save fails.
                ClearCashe()
                Return SharedOnlineProvider.Subject.Save(subject)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Sub SaveSubjectListForObject(recordId As Integer, tableId As Enums.TableId, subjectIdList As String)
            If SharedOnlineProvider IsNot Nothing Then
                ' The cache is cleared first, then subjectIdList is passed on unchanged as a
                ' single string.
                ClearCashe()
                SharedOnlineProvider.Subject.SaveSubjectListForObject(recordId, tableId, subjectIdList)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Sub
    End Class
End Namespace
