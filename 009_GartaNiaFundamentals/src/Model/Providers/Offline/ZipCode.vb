' Serves zip codes from zipCode.xml in the offline provider's cache folder, falling back to
' SharedOnlineProvider.ZipCode only when that file is absent. Checks, deletes and saves always go
' online and throw NotImplementedException when no online provider exists, and the writes call
' ClearCashe. LoadByZipCode finds entries in the LoadAll list by code and country.
Imports GartaNia.Fundamentals.Model.Providers.AddressBook
Imports GartaNia.Fundamentals.Model.AddressBook
Imports System.IO

Namespace Model.Providers.Offline

	Public Class ZipCode
		Inherits GartaNia.Fundamentals.Model.Providers.AddressBook.ZipCode

#Region " Properties "

		Private ReadOnly Property OfflineProvider As Provider
			Get
				Return CType(Me.Provider, Provider)
			End Get
		End Property

		Public Overrides ReadOnly Property OfflineStoragePath() As String
			Get
				Return Path.Combine(Me.OfflineProvider.CacheStorage.FullName, "zipCode.xml")
			End Get
		End Property

#End Region

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Public methods "

		Public Overrides Function CheckName(ByVal zipCodeId As Integer, ByVal zipCode As String, ByVal country As String) As Boolean
			If Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ZipCode.CheckName(zipCodeId, zipCode, country)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call CheckName method for this object type")
			End If
		End Function

		''' <summary>
		''' Entries are identified by code and country, not by a numeric id.
		''' </summary>
		Public Overrides Sub Delete(ByVal zipCode As String, ByVal country As String)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.ZipCode.Delete(zipCode, country)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Delete method for this object type")
			End If
		End Sub

		''' <summary>
		''' The cache is cleared before the online Save, so clearing happens even if the save
		''' throws. SaveList, below, clears only afterwards.
		''' </summary>
		Public Overrides Function Save(ByVal zipCode As GartaNia.Fundamentals.Model.AddressBook.ZipCode, ByVal ignoreStreet As Boolean) As Integer
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.ClearCashe()
				Return Me.SharedOnlineProvider.ZipCode.Save(zipCode, ignoreStreet)
			Else
				Throw New NotImplementedException("Offline provider shouldn't call Save method for this object type")
			End If
		End Function

		Public Overrides Sub SaveList(ByVal zipCodes As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Model.AddressBook.ZipCode), ByVal ignoreStreet As Boolean)
			If Not Me.SharedOnlineProvider Is Nothing Then
				Me.SharedOnlineProvider.ZipCode.SaveList(zipCodes, ignoreStreet)
				Me.ClearCashe()
			Else
				Throw New NotImplementedException("Offline provider shouldn't call SaveList method for this object type")
			End If
		End Sub

		''' <summary>
		''' An existing but empty cache file returns Nothing instead of consulting the online
		''' provider.
		''' </summary>
		Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ZipCode)
			If Me.IsOfflineExists Then
				Dim xml As String = Me.LoadXmlString
				If Not String.IsNullOrEmpty(xml) Then
					Return GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ZipCode).FromXmlString(Me.OfflineProvider.ZipCode, xml)
				Else
					Return Nothing
				End If
			ElseIf Not Me.SharedOnlineProvider Is Nothing Then
				Return Me.SharedOnlineProvider.ZipCode.LoadAll
			Else
				Return Nothing
			End If
		End Function

		''' <summary>
		''' The non-short-circuit And evaluates both the Code and the Country comparison. The first
		''' entry matching both is returned, and Nothing comes back when there is no list or no
		''' match.
		''' </summary>
		Public Overrides Function LoadByZipCode(ByVal zipCode As String, ByVal country As String) As GartaNia.Fundamentals.Model.AddressBook.ZipCode
			Dim zipCodeList As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.AddressBook.ZipCode) = Me.LoadAll
			If Not zipCodeList Is Nothing Then
				If zipCodeList.Where(Function(t) t.Code = zipCode And t.Country = country).Count Then
					Return zipCodeList.Where(Function(t) t.Code = zipCode And t.Country = country).First
				End If
			End If
			Return Nothing
		End Function

#End Region

	End Class

End Namespace
