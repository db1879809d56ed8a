' Offline provider for contact positions: LoadAll reads a cached XML file when one exists and
' otherwise asks the shared online provider. CheckName, Delete, Save and InUse go to the online
' provider and throw NotImplementedException without it. Delete and Save clear the cache through
' ClearCashe, and LoadById searches whatever LoadAll returns.
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.AddressBook

Namespace Model.Providers.Offline

    Public Class ContactPosition
        Inherits Fundamentals.Model.Providers.AddressBook.ContactPosition

#Region "Constructors"

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Offline Provider-Specific Properties"

        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Cache file contactPosition.xml inside the provider's CacheStorage directory.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "contactPosition.xml")
            End Get
        End Property

#End Region

#Region "Methods"

        Public Overrides Function CheckName(ByVal contactPositionId As Integer, ByVal position As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.ContactPosition.CheckName(contactPositionId, position)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal contactPositionId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.ContactPosition.Delete(contactPositionId)
                ' The cache is cleared only after the online delete succeeds.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function Save(ByVal contactPosition As Fundamentals.Model.AddressBook.ContactPosition) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' The cache is cleared before the online save, so even a failed save drops it.
                ClearCashe()
                Return SharedOnlineProvider.ContactPosition.Save(contactPosition)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function InUse(ByVal contactPositionId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.ContactPosition.InUse(contactPositionId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ContactPosition)
            ' An existing cache file is used on its own; if it is empty, LoadAll returns Nothing
            ' without falling back to the online provider.
            If IsOfflineExists() Then
                Dim xmlString As String = LoadXmlString()

                If Not String.IsNullOrEmpty(xmlString) Then
                    ' The objects are built from the XML with this offline ContactPosition
                    ' provider passed in.
                    Return GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ContactPosition).FromXmlString(OfflineProvider.ContactPosition, xmlString)
                End If

            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.ContactPosition.LoadAll
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(ByVal contactPositionId As Integer) As Fundamentals.Model.AddressBook.ContactPosition
            ' Searches the cached list when a cache file exists, otherwise the list from the
            ' online provider.
            Dim contactPositionList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.ContactPosition) = LoadAll()

            If contactPositionList IsNot Nothing Then
                ' FirstOrDefault gives Nothing when no position has this id; if several share it,
                ' the first in list order wins.
                Return (From o As Fundamentals.Model.AddressBook.ContactPosition In contactPositionList
                        Where o.ContactPositionId = contactPositionId).FirstOrDefault
            End If

            Return Nothing
        End Function

#End Region

    End Class

End Namespace
