' Abstract provider for icons kept in icon folders. Subclasses check names within a parent and
' load icons in full, by folder, by name fragment or by id. They also save, delete, move icons and
' report usage. For offline use, subclasses read the last edit time and apply an updated list
' stamped with a date. XML parsing goes through the model type.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Icon
Imports System.Xml

Namespace Model.Providers.Icon
	Public MustInherit Class Icon
		Inherits ProviderBase(Of Fundamentals.Model.Icon.Icon)

#Region "Public methods"

		Public MustOverride Function CheckName(iconId As Integer, name As String, parentId As Integer) As Boolean

		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of Fundamentals.Model.Icon.Icon)
		Public MustOverride Function LoadByIconFolderId(iconFolderId As Integer) As GartaNiaObjectList(Of Fundamentals.Model.Icon.Icon)
		Public MustOverride Function Search(partOfName As String) As GartaNiaObjectList(Of Fundamentals.Model.Icon.Icon)
		''' <summary>
		''' loadData lets callers fetch an icon's record without its data when only the metadata is
		''' needed.
		''' </summary>
		Public MustOverride Function LoadById(iconId As Integer, loadData As Boolean) As Fundamentals.Model.Icon.Icon

		Public MustOverride Function Save(icon As Fundamentals.Model.Icon.Icon) As Integer
		Public MustOverride Sub Delete(iconId As Integer)

		Public MustOverride Sub Move(moveIconId As Integer, moveToId As Integer)

		Public MustOverride Function InUse(iconId As Integer) As Boolean

#End Region

#Region "Public methods - Offline"

		''' <summary>
		''' The last edit time is a Double, matching the updateDate that UpdateOffline takes, so a
		''' value read here can be handed back there.
		''' </summary>
		Public MustOverride Function GetLastEditedDate() As Double
		Public MustOverride Sub UpdateOffline(iconList As GartaNiaObjectList(Of Fundamentals.Model.Icon.Icon), updateDate As Double)

#End Region

#Region "Constructor and methods"

		Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		Overrides Function FromXml(currentElement As XmlElement) As Fundamentals.Model.Icon.Icon
			Return GartaNia.Fundamentals.Model.Icon.Icon.FromXml(Me.Provider, currentElement)
		End Function

#End Region

	End Class
End Namespace
