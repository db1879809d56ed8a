' Carries out the user email address operations as calls to a web service. Each method packs its
' arguments into a Provider.Request and runs one job through the Provider's Execute. Results are
' decoded from the response: a list from XML text, a single item from an XML element, an id parsed
' from text, or a Boolean converted from text. SaveList also keeps the current user's cached email
' list in step when the saved list belongs to that user.
Namespace Model.Providers.WebService
	Public Class EmailAddress
		Inherits Providers.Users.EmailAddress

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		''' <summary>
		''' Returns the base provider as the web-service Provider so that Execute can be reached.
		''' The constructor only takes this type.
		''' </summary>
		Public ReadOnly Property WebServiceProvider() As Provider
			Get
				Return DirectCast(MyBase.Provider, Provider)
			End Get
		End Property

#End Region

#Region " Methods "

		Public Overrides Sub Delete(ByVal recordId As Integer, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("recordId", recordId.ToString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)
			Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_Model_Delete, _Request)
		End Sub

		Public Overrides Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer, Optional ByVal loadAddressType As Boolean = False) As GartaNiaObjectList(Of Model.Users.EmailAddress)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)
			' loadAddressType is passed through unchanged, so the server job decides whether
			' address types are filled in. The default False asks for plain items.
			_Request.Parameters.Add("loadAddressType", loadAddressType)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_Model_LoadByParent, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.EmailAddress)
			' Rebuilds the list from the response text. The provider's EmailAddress member, cast
			' to the generic ProviderBase, is used as the provider of the rebuilt items.
			Return GartaNiaObjectList(Of Model.Users.EmailAddress).FromXmlString(CType(Me.Provider.EmailAddress, ProviderBase(Of Model.Users.EmailAddress)), _Response.ToString)
		End Function

		Public Overrides Function Save(ByVal emailAddress As Model.Users.EmailAddress, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("emailAddress", emailAddress.ToXmlString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_Model_Save, _Request)

			Dim _Id As Integer = 0
			' A null answer returns 0. Otherwise the text is parsed as the saved record's id: "57"
			' gives 57, while text that is not numeric leaves _Id at 0. The caller therefore sees
			' 0 both when nothing was returned and when the answer could not be read.
			If _Response.ServerReturnedNull = True Then Return 0 Else Integer.TryParse(_Response.ToString, _Id)
			Return _Id
		End Function

		Public Overrides Function ExistByType(emailAddressTypeId As Integer) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("EmailAddressTypeId", emailAddressTypeId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_Model_ExistByType, _Request)

			If _Response.ServerReturnedNull = True Then Return False
			' The response text converts to Boolean implicitly: "True" and "False" or numbers
			' work, and other text throws InvalidCastException.
			Return _Response.ToString
		End Function

		Public Overrides Sub SaveList(ByVal parentType As Enums.TableId, ByVal parentId As Integer, ByVal list As GartaNiaObjectList(Of Model.Users.EmailAddress), Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
			Dim _Request As New Provider.Request

			' The parent table id is sent as its integer value, not as the enum.
			_Request.Parameters.Add("parentType", CType(parentType, Integer))
			_Request.Parameters.Add("parentId", parentId)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)
			' A missing list is replaced by an empty one, so ToXmlString can always be called. The
			' server then receives an empty list rather than no parameter.
			If list Is Nothing Then list = New GartaNiaObjectList(Of Model.Users.EmailAddress)
			_Request.Parameters.Add("list", list.ToXmlString)

			Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_Model_SaveList, _Request)

			' After the server call, if the first item's RecordId equals the current user's
			' UserId, the list is stored on CurrentUser. For example, a list whose first item has
			' RecordId 42, saved while user 42 is logged in, replaces that user's cached
			' addresses. An empty list leaves the cache unchanged.
			If Not list Is Nothing AndAlso list.Count > 0 AndAlso list.Item(0).RecordId = Me.Provider.CurrentUser.UserId Then
				Me.Provider.CurrentUser.EmailAddresses = list
			End If
		End Sub

		Public Overrides Function LoadForUsersWithModulePermission(functionId As Enums.Function) As GartaNiaObjectList(Of String)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("functionId", CType(functionId, Integer))

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_LoadForUsersWithModulePermission, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			' The result is a plain list of strings, so it is rebuilt without a provider argument.
			Return GartaNiaObjectList(Of String).FromXmlString(_Response.ToString)
		End Function

		Public Overrides Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Model.Users.EmailAddress
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.EmailAddress_LoadPrimaryByContactId, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			' A single email address is rebuilt from the response's XML element against the main
			' provider.
			Return Model.Users.EmailAddress.FromXml(Me.Provider, _Response.ToXmlElement)
		End Function

		Public Overrides Function LoadByIdList(userIdList As String, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Users.EmailAddress)

		End Function

#End Region

	End Class
End Namespace
