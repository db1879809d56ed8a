' Offline provider for address types: reads come from a cached XML file when it exists, and every
' write or check is handed to the shared online provider. Writes clear the cache through
' ClearCashe so a later LoadAll does not serve old data. Every write and check method throws
' NotImplementedException when no online provider is shared. LoadAll feeds the other readers:
' LoadByTableId filters its translated result by the table's Show flag,
' LoadAddressTypeByOutlookAlias picks from that filtered list, and LoadById searches the
' untranslated list.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model.Providers.AddressBook

Namespace Model.Providers.Offline

    Public Class AddressType
        Inherits Fundamentals.Model.Providers.AddressBook.AddressType

#Region "Constructors"

        Public Sub New(ByVal provider As Provider)
            MyBase.New(provider)
        End Sub

#End Region

#Region "Offline Provider-Specific Properties"

        ''' <summary>
        ''' Typed view of the inherited Provider, giving access to its CacheStorage directory and
        ''' its AddressType provider.
        ''' </summary>
        Private ReadOnly Property OfflineProvider As Provider
            Get
                Return Provider
            End Get
        End Property

        ''' <summary>
        ''' Path of the address type cache file, addressType.xml inside the provider's CacheStorage
        ''' directory.
        ''' </summary>
        Public Overrides ReadOnly Property OfflineStoragePath As String
            Get
                Return IO.Path.Combine(OfflineProvider.CacheStorage.FullName, "addressType.xml")
            End Get
        End Property

#End Region

#Region "Methods"

        ''' <summary>
        ''' Like every write and check below, this needs the shared online provider and throws
        ''' NotImplementedException when it is absent.
        ''' </summary>
        Public Overrides Function CheckName(ByVal id As Integer, ByVal name As String) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AddressType.CheckName(id, name)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
            End If
        End Function

        Public Overrides Sub Delete(ByVal addressTypeId As Integer)
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.AddressType.Delete(addressTypeId)
                ' The cache is cleared only after the online delete succeeds; an exception leaves
                ' it in place.
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
            End If
        End Sub

        Public Overrides Function InUse(ByVal addressTypeId As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AddressType.InUse(addressTypeId)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
            End If
        End Function

        Public Overrides Function Save(ByVal addressType As Fundamentals.Model.AddressBook.AddressType) As Integer
            If SharedOnlineProvider IsNot Nothing Then
                ' Here the cache is cleared before the online save, so it is gone even if the save
                ' throws.
                ClearCashe()
                Return SharedOnlineProvider.AddressType.Save(addressType)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
            End If
        End Function

        Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, ByVal onShowBitMask As Integer) As Boolean
            If SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AddressType.CheckOutlookType(id, type, onShowBitMask)
            Else
                Throw New NotImplementedException("Offline provider shouldn't call CheckOutlookType method for this object type")
            End If
        End Function

        Public Overrides Sub SaveList(ByVal addressTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType))
            If SharedOnlineProvider IsNot Nothing Then
                SharedOnlineProvider.AddressType.SaveList(addressTypeList)
                ClearCashe()
            Else
                Throw New NotImplementedException("Offline provider shouldn't call SaveList method for this object type")
            End If
        End Sub

        Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType)
            ' When the cache file exists it is used alone: an empty file gives Nothing without
            ' trying the online provider.
            If IsOfflineExists() Then
                Dim xmlString As String = LoadXmlString()
                Dim result As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType) = Nothing

                If Not String.IsNullOrEmpty(xmlString) Then
                    ' The objects are built from the XML with this offline AddressType provider
                    ' passed in.
                    result = GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType).FromXmlString(OfflineProvider.AddressType, xmlString)
                End If

                If result IsNot Nothing Then

                    If translateLabels Then

                        For Each addressType As Fundamentals.Model.AddressBook.AddressType In result
                            ' Replaces each Name with its label from Label.GetLabel, changing the
                            ' objects in the list that is returned.
                            addressType.Name = Label.GetLabel(addressType.Name, Provider)
                        Next

                    End If

                End If

                Return result
            ElseIf SharedOnlineProvider IsNot Nothing Then
                Return SharedOnlineProvider.AddressType.LoadAll(translateLabels)
            End If

            ' Reached only when there is no cache file and no shared online provider.
            Return Nothing
        End Function

        Public Overrides Function LoadByTableId(ByVal tableId As TableId) As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType)
            ' Starts from translated names, so entries returned here carry labels rather than
            ' stored names.
            Dim addressTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType) = LoadAll(True)

            If addressTypeList IsNot Nothing Then

                ' Walks backwards so RemoveAt never shifts an entry not yet visited. Example: with
                ' three types where index 1 has ShowOnCompany False, i runs 2, 1, 0 and only index
                ' 1 is removed, leaving two.
                For i As Integer = addressTypeList.Count - 1 To 0 Step -1

                    ' Any other TableId leaves the list unfiltered.
                    Select Case tableId
                        Case TableId.Company

                            If addressTypeList(i).ShowOnCompany = False Then
                                addressTypeList.RemoveAt(i)
                            End If

                        Case TableId.Person

                            If addressTypeList(i).ShowOnPerson = False Then
                                addressTypeList.RemoveAt(i)
                            End If

                        Case TableId.User

                            If addressTypeList(i).ShowOnUser = False Then
                                addressTypeList.RemoveAt(i)
                            End If

                    End Select

                Next

            End If

            Return addressTypeList
        End Function

        Public Overrides Function LoadAddressTypeByOutlookAlias(ByVal outlookAddressType As Fundamentals.Model.AddressBook.AddressType.OutlookAddressType, ByVal tableId As TableId) As Fundamentals.Model.AddressBook.AddressType
            Dim addressTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType) = LoadByTableId(tableId)

            ' Returns the first type in the table-filtered list whose OutlookType matches, or
            ' Nothing when none matches or nothing was loaded.
            If addressTypeList IsNot Nothing AndAlso addressTypeList.Where(Function(t) t.OutlookType = outlookAddressType).Count > 0 Then
                Return addressTypeList.Where(Function(t) t.OutlookType = outlookAddressType).First
            End If

            Return Nothing
        End Function

        Public Overrides Function LoadById(ByVal addressTypeId As Integer) As Fundamentals.Model.AddressBook.AddressType
            ' Uses untranslated names, unlike LoadByTableId, so Name holds the stored value.
            Dim addressTypeList As GartaNiaObjectList(Of Fundamentals.Model.AddressBook.AddressType) = LoadAll(False)

            If addressTypeList IsNot Nothing AndAlso addressTypeList.Where(Function(t) t.AddressTypeId = addressTypeId).Count > 0 Then
                Return addressTypeList.Where(Function(t) t.AddressTypeId = addressTypeId).First
            End If

            Return Nothing
        End Function

#End Region

    End Class

End Namespace
