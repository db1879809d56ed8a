' Carries out the user address operations by forwarding each call to a web service. Every method
' builds a Provider.Request, adds named parameters, and passes it with a job identifier to Execute
' on the Provider given to the constructor. The load methods check ServerReturnedNull first, so an
' empty server answer gives Nothing or False. Otherwise they rebuild the result from the XML text
' the server sent back.
Namespace Model.Providers.WebService
	Public Class [Address]
		Inherits Providers.Users.Address

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		''' <summary>
		''' Returns the base class's provider as the web-service Provider type so that Execute can
		''' be called. The constructor only accepts that type.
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

			' The record id is sent as text, while the log ids are sent as integers. Nothing is
			' read back, so the ByRef logEntryDataId stays as the caller passed it.
			_Request.Parameters.Add("recordId", recordId.ToString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)
			Me.WebServiceProvider.Execute(Enums.Job.Address_Model_Delete, _Request)
		End Sub

		Public Overrides Sub Save(ByVal address As Model.Users.Address, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0)
			Dim _Request As New Provider.Request

			' The whole address goes in one parameter as its XML serialization. This override is a
			' Sub, so no new id comes back to the caller.
			_Request.Parameters.Add("address", address.ToXmlString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)
			Me.WebServiceProvider.Execute(Enums.Job.Address_Model_Save, _Request)
		End Sub

		Public Overrides Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Users.Address)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Address_Model_LoadByParent, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Address)
			' Rebuilds the list from the response text. The provider's Address member, cast to
			' ProviderBase(Of Address), is passed as the provider for the rebuilt items.
			Return GartaNiaObjectList(Of Model.Users.Address).FromXmlString(CType(Me.Provider.Address, ProviderBase(Of Model.Users.Address)), _Response.ToString)
		End Function

		Public Overrides Function ExistByType(addressTypeId As Integer) As Boolean
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("AddressTypeId", addressTypeId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Address_Model_ExistByType, _Request)

			If _Response.ServerReturnedNull = True Then Return False
			' Visual Basic converts the response text to Boolean implicitly. "True", "False" and
			' numeric text convert (for example "0" gives False and "1" gives True), but any other
			' text throws InvalidCastException.
			Return _Response.ToString
		End Function

		Public Overrides Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Model.Users.Address
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Address_LoadPrimaryByContactId, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			' A single address comes back as an XML element, not as a list string, so it is
			' rebuilt with FromXml against the main provider.
			Return Model.Users.Address.FromXml(Me.Provider, _Response.ToXmlElement)
		End Function

		Public Overrides Function LoadByIdList(userIdList As String, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Users.Address)

		End Function

#End Region

	End Class
End Namespace
