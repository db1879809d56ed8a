' Offline provider for agenda functions that reads from a cached XML file when one exists and
' otherwise from the shared online provider. Save, Delete, InUse and CheckName are always
' forwarded to the online provider and throw NotImplementedException when none is set. Save and
' Delete also call ClearCashe, so later reads do not rely on the old cached file. LoadById does no
' lookup of its own: it filters the result of LoadAll.
Imports System.IO
Imports GartaNia.Fundamentals.Model.Agenda

Namespace Model.Providers.Offline

    Public Class AgendaFunction

        Inherits Agenda.AgendaFunction

        Public Sub New(ByVal provider As Offline.Provider)
            MyBase.New(provider)
        End Sub

#Region "Private Properties"
        ''' <summary>
        ''' Narrows the base Provider to the offline type so CacheStorage can be reached; the
        ''' constructor only accepts an Offline.Provider, so the cast holds.
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Offline.Provider
            Get
                Return CType(Provider, Offline.Provider)
            End Get
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Cache file name used by IsOfflineExists and LoadXmlString, placed in the provider's
        ''' cache directory.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath() As String
            Get
                Return Path.Combine(OfflineProvider.CacheStorage.FullName, "agendaFunction.xml")
            End Get
        End Property

        Public Overrides Function Save(ByVal agendaFunction As Fundamentals.Model.Agenda.AgendaFunction) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' ClearCashe runs before the online save, so it still runs even if that save
                ' throws.
                ClearCashe()
                Return SharedOnlineProvider.AgendaFunction.Save(agendaFunction)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal functionId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.AgendaFunction.Delete(functionId)

                ' Here the cache is cleared only after the online delete returns, so a failed
                ' delete leaves the cache untouched.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(ByVal functionId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AgendaFunction.InUse(functionId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function CheckName(ByVal functionId As Integer, ByVal name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AgendaFunction.CheckName(functionId, name)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        ''' <summary>
        ''' The cached file wins over the online provider. If the file exists but its text is null
        ''' or empty, Nothing is returned and the online provider is not tried.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaFunction)
            If IsOfflineExists() Then
                Dim _AllString As String = LoadXmlString()
                If Not String.IsNullOrEmpty(_AllString) Then
                    ' The offline provider's own AgendaFunction is passed as the owner of the
                    ' deserialized items.
                    Return GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaFunction).FromXmlString(OfflineProvider.AgendaFunction, _AllString)
                Else
                    Return Nothing
                End If
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AgendaFunction.LoadAll()
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Scans the whole LoadAll result for the first item whose Id matches; returns Nothing when
        ''' the list is missing or there is no match.
        ''' </summary>
        Public Overrides Function LoadById(ByVal functionId As Integer) As Fundamentals.Model.Agenda.AgendaFunction
            Dim _AllList As GartaNiaObjectList(Of Fundamentals.Model.Agenda.AgendaFunction) = LoadAll()
            If _AllList IsNot Nothing Then
                Return _AllList.Where(Function(t) t.Id = functionId).FirstOrDefault()
            Else
                Return Nothing
            End If
        End Function

#End Region

    End Class

End Namespace
