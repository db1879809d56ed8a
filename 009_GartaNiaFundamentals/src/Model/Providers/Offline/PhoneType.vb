' Gives phone types the same offline arrangement: reads come from phoneType.xml under the cache
' folder when it exists and otherwise from SharedOnlineProvider.PhoneType. Checks and writes
' always go to the online provider and throw NotImplementedException without one. LoadAll
' optionally replaces each Name with its label. LoadByTableId and LoadPhoneTypeByOutlookAlias work
' on the translated, table-filtered list, while LoadById uses raw names. Delete, Save and SaveList
' call ClearCashe.
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.AddressBook
Imports System.IO
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline

	Public Class PhoneType
		Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.PhoneType

#Region " Properties "

		Private ReadOnly Property OfflineProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' The cache file is CacheStorage joined with phoneType.xml, so a folder named cache yields
		''' cache\phoneType.xml.
		''' </summary>
		Public Overrides ReadOnly Property OfflineStoragePath() As String
			Get
				Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "phoneType.xml")
			End Get
		End Property

#End Region

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Public methods "

		Public Overrides Function CheckName(ByVal phoneTypeId As Integer, ByVal Name As String) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.PhoneType.CheckName(phoneTypeId, Name)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
			End If
		End Function

		''' <summary>
		''' An exception from the online delete leaves ClearCashe uncalled.
		''' </summary>
		Public Overrides Sub Delete(ByVal phoneTypeId As Integer)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.PhoneType.Delete(phoneTypeId)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
			End If
		End Sub

		Public Overrides Function InUse(ByVal phoneTypeId As Integer) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.PhoneType.InUse(phoneTypeId)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
			End If
		End Function

		''' <summary>
		''' ClearCashe is called before the online save rather than after it, so it runs even if the
		''' save fails.
		''' </summary>
		Public Overrides Function Save(ByVal phoneType As Model.AddressBook.PhoneType) As Integer
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.ClearCashe()
				Return Me.SharedOnlineProvider.PhoneType.Save(phoneType)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
			End If
		End Function

		''' <summary>
		''' The cache is cleared once, after the online provider has handled the whole list.
		''' </summary>
		Public Overrides Sub SaveList(ByVal phoneTypeList As GartaNiaObjectList(Of Model.AddressBook.PhoneType))
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.PhoneType.SaveList(phoneTypeList)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call SaveList method for this object type")
			End If
		End Sub

		Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Model.AddressBook.PhoneType.OutlookPhoneType, ByVal onShowBitMask As Integer) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.PhoneType.CheckOutlookType(id, type, onShowBitMask)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckOutlookType method for this object type")
			End If
		End Function

		''' <summary>
		''' Only a list built from the offline XML is translated here, with Label.GetLabel rewriting
		''' each Name in place. The online branch forwards translateLabels instead. If the file
		''' exists but reads empty, the result stays Nothing.
		''' </summary>
		Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
			If Me.IsOfflineExists Then
				Dim xml As String = Me.LoadXmlString
				Dim result As GartaNiaObjectList(Of Model.AddressBook.PhoneType) = Nothing
				If Not String.IsNullOrEmpty(xml) Then
					result = GartaNiaObjectList(Of Model.AddressBook.PhoneType).FromXmlString(Me.OfflineProvider.PhoneType, xml)
				End If
				'Translate labels
				If Not result Is Nothing AndAlso translateLabels Then
					For Each phoneType As Model.AddressBook.PhoneType In result
						phoneType.Name = GartaNia.Fundamentals.Label.GetLabel(phoneType.Name, Me.Provider)
					Next
				End If
				Return result
			ElseIf Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.PhoneType.LoadAll(translateLabels)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' The reverse loop lets RemoveAt run safely while iterating. For Company, Person or User,
		''' entries whose ShowOn flag for that table is false are dropped, and other TableId values
		''' leave the list untouched.
		''' </summary>
		Public Overrides Function LoadByTableId(ByVal tableId As Fundamentals.Enums.TableId) As GartaNiaObjectList(Of Model.AddressBook.PhoneType)
			Dim list As GartaNiaObjectList(Of Model.AddressBook.PhoneType) = Me.LoadAll(True)
			If Not list Is Nothing Then
				For I As Integer = list.Count - 1 To 0 Step -1
					Select Case tableId
						Case TableId.Company
							If Not list(I).ShowOnCompany Then list.RemoveAt(I)
						Case TableId.Person
							If Not list(I).ShowOnPerson Then list.RemoveAt(I)
						Case TableId.User
							If Not list(I).ShowOnUser Then list.RemoveAt(I)
						Case Else
							'Do nothing
					End Select
				Next
			End If
			Return list
		End Function

		''' <summary>
		''' Looks only among phone types shown for tableId and returns the first whose OutlookType
		''' equals outlookPhoneType, or Nothing.
		''' </summary>
		Public Overrides Function LoadPhoneTypeByOutlookAlias(ByVal outlookPhoneType As Model.AddressBook.PhoneType.OutlookPhoneType, ByVal tableId As Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
			Dim phoneTypeList As GartaNiaObjectList(Of Model.AddressBook.PhoneType) = Me.LoadByTableId(tableId)
			If Not phoneTypeList Is Nothing Then
				If phoneTypeList.Where(Function(t) t.OutlookType = outlookPhoneType).Count Then
					Return phoneTypeList.Where(Function(t) t.OutlookType = outlookPhoneType).First
				End If
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Loads without translation, so the returned Name is the stored one. Duplicate ids yield
		''' the first match.
		''' </summary>
		Public Overrides Function LoadById(ByVal PhoneTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.PhoneType
			Dim phoneTypeList As GartaNiaObjectList(Of Model.AddressBook.PhoneType) = Me.LoadAll(False)
			If Not phoneTypeList Is Nothing Then
				If phoneTypeList.Where(Function(t) t.PhoneTypeId = PhoneTypeId).Count Then
					Return phoneTypeList.Where(Function(t) t.PhoneTypeId = PhoneTypeId).First
				End If
			End If
			Return Nothing
		End Function

#End Region

	End Class

End Namespace
