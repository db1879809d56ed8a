' Serves e-mail address types from emailAddressType.xml in the offline provider's cache folder,
' and passes checks and writes to SharedOnlineProvider.EmailAddressType, throwing
' NotImplementedException when no online provider is set. LoadAll can translate each Name through
' Label.GetLabel. LoadByTableId narrows the translated list by the ShowOn flags, and
' LoadEmailAddressTypeByOutlookAlias searches within that narrowed list. LoadById reads
' untranslated names. Delete, Save and SaveList call ClearCashe.
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.AddressBook
Imports System.IO
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Offline

	Public Class EmailAddressType
		Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.EmailAddressType

#Region " Properties "

		''' <summary>
		''' Cast gives access to CacheStorage and to the provider's EmailAddressType instance, which
		''' FromXmlString receives.
		''' </summary>
		Private ReadOnly Property OfflineProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

		Public Overrides ReadOnly Property OfflineStoragePath() As String
			Get
				Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "emailAddressType.xml")
			End Get
		End Property

#End Region

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Public methods "

		Public Overrides Function CheckName(ByVal emailAddressTypeId As Integer, ByVal Name As String) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.EmailAddressType.CheckName(emailAddressTypeId, Name)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
			End If
		End Function

		''' <summary>
		''' ClearCashe follows the online delete, so it is skipped if that delete throws.
		''' </summary>
		Public Overrides Sub Delete(ByVal emailAddressTypeId As Integer)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.EmailAddressType.Delete(emailAddressTypeId)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
			End If
		End Sub

		Public Overrides Function InUse(ByVal emailAddressTypeId As Integer) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.EmailAddressType.InUse(emailAddressTypeId)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
			End If
		End Function

		''' <summary>
		''' Here ClearCashe precedes the online call, so the cache is cleared whether or not Save
		''' succeeds.
		''' </summary>
		Public Overrides Function Save(ByVal emailAddressType As Model.AddressBook.EmailAddressType) As Integer
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.ClearCashe()
				Return Me.SharedOnlineProvider.EmailAddressType.Save(emailAddressType)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
			End If
		End Function

		''' <summary>
		''' Clears the cache only after the whole online SaveList has returned.
		''' </summary>
		Public Overrides Sub SaveList(ByVal emailAddressTypeList As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType))
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.EmailAddressType.SaveList(emailAddressTypeList)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call SaveList method for this object type")
			End If
		End Sub

		''' <summary>
		''' Passes the id, the Outlook type and onShowBitMask on unchanged, so the online provider
		''' alone decides the result.
		''' </summary>
		Public Overrides Function CheckOutlookType(ByVal id As Integer, ByVal type As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal onShowBitMask As Integer) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.EmailAddressType.CheckOutlookType(id, type, onShowBitMask)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckOutlookType method for this object type")
			End If
		End Function

		''' <summary>
		''' Translation applies only to a list parsed from the offline file, and it overwrites Name
		''' on those objects in place. On the online path the translateLabels flag is simply passed
		''' along. An existing file with empty content gives Nothing, not an online fallback.
		''' </summary>
		Public Overrides Function LoadAll(ByVal translateLabels As Boolean) As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType)
			If Me.IsOfflineExists Then
				Dim xml As String = Me.LoadXmlString
				Dim result As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType) = Nothing
				If Not String.IsNullOrEmpty(xml) Then
					result = GartaNiaObjectList(Of Model.AddressBook.EmailAddressType).FromXmlString(Me.OfflineProvider.EmailAddressType, xml)
				End If
				'Translate labels
				If Not result Is Nothing AndAlso translateLabels Then
					For Each emailAddressType As Model.AddressBook.EmailAddressType In result
						emailAddressType.Name = GartaNia.Fundamentals.Label.GetLabel(emailAddressType.Name, Me.Provider)
					Next
				End If
				Return result
			ElseIf Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.EmailAddressType.LoadAll(translateLabels)
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' Loads translated names, then removes entries from the end. Company, Person and User each
		''' drop entries whose matching ShowOn flag is false, and any other TableId keeps the whole
		''' list.
		''' </summary>
		Public Overrides Function LoadByTableId(ByVal tableId As Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.AddressBook.EmailAddressType)
			Dim list As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType) = Me.LoadAll(True)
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
		''' Searches only the types visible for tableId, so a type hidden for that table is never
		''' returned. It returns the first match on OutlookType, or Nothing.
		''' </summary>
		Public Overrides Function LoadEmailAddressTypeByOutlookAlias(ByVal outlookEmailAddressType As Model.AddressBook.EmailAddressType.OutlookEmailAddressType, ByVal tableId As Fundamentals.Enums.TableId) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
			Dim emailAddressTypeList As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType) = Me.LoadByTableId(tableId)
			If Not emailAddressTypeList Is Nothing Then
				If emailAddressTypeList.Where(Function(t) t.OutlookType = outlookEmailAddressType).Count Then
					Return emailAddressTypeList.Where(Function(t) t.OutlookType = outlookEmailAddressType).First
				End If
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Uses LoadAll(False), so the result's Name holds the stored value, not the label text.
		''' </summary>
		Public Overrides Function LoadById(ByVal emailAddressTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.EmailAddressType
			Dim emailAddressTypeList As GartaNiaObjectList(Of Model.AddressBook.EmailAddressType) = Me.LoadAll(False)
			If Not emailAddressTypeList Is Nothing Then
				If emailAddressTypeList.Where(Function(t) t.EmailAddressTypeId = emailAddressTypeId).Count Then
					Return emailAddressTypeList.Where(Function(t) t.EmailAddressTypeId = emailAddressTypeId).First
				End If
			End If
			Return Nothing
		End Function

#End Region

	End Class

End Namespace
