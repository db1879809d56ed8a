' Maps Model.Users.UserInformation records to and from XML and lists the lookups a concrete
' subclass must supply. ToXml and FromXml use the same eleven attribute names, from userId through
' managerId, so a record written by ToXml reads back with the same fields through FromXml.
' Renaming an attribute in one method without the other breaks that round trip. The load methods
' are left abstract.
Imports GartaNia.Fundamentals.Model.Providers.System
Imports GartaNia.Fundamentals.Model.Providers.Users
Imports GartaNia.Fundamentals.Model.Users


Namespace Model.Providers.Users
	Public MustInherit Class UserInformation
		Inherits ProviderBase(Of GartaNia.Fundamentals.Model.Users.UserInformation)

#Region " Constructor "

		Public Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

#End Region

#Region " Methods "

#Region " Serialization "

		Public Overrides Function FromXml(currentElement As System.Xml.XmlElement) As GartaNia.Fundamentals.Model.Users.UserInformation
			' Builds the object here from attributes instead of delegating to a shared FromXml on
			' the model, as the other providers shown do; userId and managerId are read as
			' integers and the rest as strings.
			Return New GartaNia.Fundamentals.Model.Users.UserInformation(Me.Provider) With {
			.UserId = Me.GetInteger(currentElement, "userId"),
			                            .DisplayName = Me.GetString(currentElement, "displayName"),
			                            .Account = Me.GetString(currentElement, "account"),
			                            .Initials = Me.GetString(currentElement, "initials"),
			                            .FirstName = Me.GetString(currentElement, "firstName"),
			                            .LastName = Me.GetString(currentElement, "lastName"),
			                            .Description = Me.GetString(currentElement, "description"),
			                            .Title = Me.GetString(currentElement, "title"),
			                            .Department = Me.GetString(currentElement, "department"),
			                            .Company = Me.GetString(currentElement, "company"),
			                            .ManagerId = Me.GetInteger(currentElement, "managerId")
			}
		End Function

		Public Overrides Function ToXml(item As GartaNia.Fundamentals.Model.Users.UserInformation, parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			' MyBase.ToXml supplies the element for this item, and the attributes are set on it
			' afterwards, before it is appended to parentElement.
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(item, parentElement)

			' The order of these attributes does not matter for FromXml, which looks each one up
			' by name.
			Me.SetAttribute(currentElement, "userId", item.UserId)
			Me.SetAttribute(currentElement, "displayName", item.DisplayName)
			Me.SetAttribute(currentElement, "account", item.Account)
			Me.SetAttribute(currentElement, "initials", item.Initials)
			Me.SetAttribute(currentElement, "firstName", item.FirstName)
			Me.SetAttribute(currentElement, "lastName", item.LastName)
			Me.SetAttribute(currentElement, "description", item.Description)
			Me.SetAttribute(currentElement, "title", item.Title)
			Me.SetAttribute(currentElement, "department", item.Department)
			Me.SetAttribute(currentElement, "company", item.Company)
			Me.SetAttribute(currentElement, "managerId", item.ManagerId)

			' Insert into document...
			parentElement.AppendChild(currentElement)

			' Return this item...
			Return currentElement
		End Function

#End Region

#Region " Legacy "
		Public MustOverride Function LoadUserId() As Integer
		Public MustOverride Function LoadById(userId As Int32) As GartaNia.Fundamentals.Model.Users.UserInformation
		''' <summary>
		''' An overload that takes a displayName string in addition to the id; both overloads return
		''' a single record.
		''' </summary>
		Public MustOverride Function LoadById(userId As Int32, displayName As String) As GartaNia.Fundamentals.Model.Users.UserInformation
		Public MustOverride Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Users.UserInformation)
#End Region

#End Region

	End Class
End Namespace
