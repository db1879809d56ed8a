' Serves contact types from an XML cache file in the offline provider's CacheStorage folder, and
' hands every write and every check to SharedOnlineProvider.ContactType when that is set; without
' it these calls throw NotImplementedException. LoadAll is the one read path. LoadAllAllowed trims
' its result by permission, and LoadById and LoadByIdString filter on top of LoadAll or
' LoadAllAllowed. Delete and Save also call ClearCashe around the online call.
#Region " Imports "

Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.AddressBook
Imports System.IO

#End Region

Namespace Model.Providers.Offline

	Public Class ContactType
		Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.ContactType

#Region " Properties "

		''' <summary>
		''' Casts the base Provider to the offline Provider so that CacheStorage and its ContactType
		''' member can be reached.
		''' </summary>
		Private ReadOnly Property OfflineProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

		''' <summary>
		''' Joins the fixed file name onto the CacheStorage folder, so a folder named cache gives
		''' cache\contactType.xml.
		''' </summary>
		Public Overrides ReadOnly Property OfflineStoragePath() As String
			Get
				Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "contactType.xml")
			End Get
		End Property

#End Region

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Public methods "

		Public Overrides Function CheckName(ByVal contactTypeId As Integer, ByVal description As String) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ContactType.CheckName(contactTypeId, description)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
			End If
		End Function
		''' <summary>
		''' The online delete runs first, so ClearCashe is reached only if that call returns without
		''' throwing.
		''' </summary>
		Public Overrides Sub Delete(ByVal contactTypeId As Integer)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.ContactType.Delete(contactTypeId)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
			End If
		End Sub
		Public Overrides Function InUse(ByVal contactTypeId As Integer) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ContactType.InUse(contactTypeId)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call InUse method for this object type")
			End If
		End Function
		''' <summary>
		''' ClearCashe runs before the online save, so the cache is cleared even when the online
		''' Save throws.
		''' </summary>
		Public Overrides Function Save(ByVal contactType As Model.AddressBook.ContactType) As Integer
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.ClearCashe()
				Return Me.SharedOnlineProvider.ContactType.Save(contactType)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
			End If
		End Function

		Public Overrides Function LoadAllInUse() As GartaNiaObjectList(Of Model.AddressBook.ContactType)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ContactType.LoadAllInUse()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call LoadAllInUse method for this object type")
			End If
		End Function

		''' <summary>
		''' The offline file wins whenever it exists. If it exists but LoadXmlString gives Nothing
		''' or an empty string, the method falls through to Nothing and does not ask the online
		''' provider. The online list is used only when there is no offline file, and Nothing is
		''' returned when neither source is available.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
			If Me.IsOfflineExists Then
				Dim xml As String = Me.LoadXmlString
				If Not String.IsNullOrEmpty(xml) Then
					Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType).FromXmlString(Me.OfflineProvider.ContactType, xml)
				End If
			ElseIf Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ContactType.LoadAll
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Removes entries from the list LoadAll returned, walking from the end so that RemoveAt
		''' does not shift indices still to be visited. Filtering happens only when
		''' Contact.ArePermissionsAllowed is set, and a Nothing list passes straight through.
		''' </summary>
		Public Overrides Function LoadAllAllowed() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
			Dim contactTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = Me.LoadAll
			If Not contactTypeList Is Nothing Then
				If GartaNia.Fundamentals.Model.AddressBook.Contact.ArePermissionsAllowed Then
					For I As Integer = contactTypeList.Count - 1 To 0 Step -1
						If Not contactTypeList(I).HasPermission Then
							contactTypeList.RemoveAt(I)
						End If
					Next
				End If
			End If
			Return contactTypeList
		End Function

		''' <summary>
		''' Count is used as a Boolean, so any nonzero count counts as a match. With duplicate ids
		''' the first match wins, and Nothing comes back when there is no list or no match.
		''' </summary>
		Public Overrides Function LoadById(ByVal contactTypeId As Integer) As GartaNia.Fundamentals.Model.AddressBook.ContactType
			Dim zipCodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = Me.LoadAll
			If Not zipCodeList Is Nothing Then
				If zipCodeList.Where(Function(t) t.ContactTypeId = contactTypeId).Count Then
					Return zipCodeList.Where(Function(t) t.ContactTypeId = contactTypeId).First
				End If
			End If
			Return Nothing
		End Function
		Public Overrides Function LoadAllReferenced(ByVal contactId As Integer, ByVal checkPermissions As Boolean) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
			Throw New Exception("We should never be here!")
		End Function

		''' <summary>
		''' "-1" returns every allowed type. Any other value is read as space-separated ids: "3 x 7"
		''' keeps ids 3 and 7 and skips "x", as it also skips the empty tokens that double spaces
		''' produce.
		''' </summary>
		Public Overrides Function LoadByIdString(ByVal contactTypeString As String) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType)
			Dim contactTypeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ContactType) = Me.LoadAllAllowed
			If Not contactTypeList Is Nothing Then
				If contactTypeString = "-1" Then
					Return contactTypeList
				Else
					'Parse the string and create a list of ids
					Dim idList As New List(Of Integer)
					Dim contactTypeId As Integer
					For Each str As String In contactTypeString.Split(" "c)
						If Integer.TryParse(str, contactTypeId) Then
							idList.Add(contactTypeId)
						End If
					Next
					' Matches on Id, not ContactTypeId. A string with no parsable ids removes
					' every entry and returns an empty list.
					For I As Integer = contactTypeList.Count - 1 To 0 Step -1
						If Not idList.Contains(contactTypeList(I).Id) Then
							contactTypeList.RemoveAt(I)
						End If
					Next
				End If
			End If
			Return contactTypeList
		End Function

#End Region

	End Class

End Namespace
