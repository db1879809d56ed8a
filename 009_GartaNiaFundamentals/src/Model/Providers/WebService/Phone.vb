Namespace Model.Providers.WebService
	Public Class Phone
		Inherits Providers.Users.Phone

#Region " Constructors "

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

#End Region

#Region " Properties "

		''' <summary>
		''' Returns the base provider as the web-service Provider. The constructor accepts only that
		''' type, so Execute can be called through this property.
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

			' The record id goes as text and the log ids as integers. The ByRef logEntryDataId is
			' not updated from the response.
			_Request.Parameters.Add("recordId", recordId.ToString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)
			Me.WebServiceProvider.Execute(Enums.Job.Phone_Model_Delete, _Request)
		End Sub

		Public Overrides Function Save(ByVal phone As Model.Users.Phone, Optional ByVal logEntryId As Integer = 0, Optional ByRef logEntryDataId As Integer = 0) As Integer
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("phone", phone.ToXmlString)
			_Request.Parameters.Add("logEntryId", logEntryId)
			_Request.Parameters.Add("logEntryDataId", logEntryDataId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Phone_Model_Save, _Request)

			Dim _Id As Integer = 0
			' Returns 0 when the server returns null, or when the answer is not an integer.
			' Otherwise it returns the parsed id: for example, "12" gives 12.
			If _Response.ServerReturnedNull = True Then Return 0 Else Integer.TryParse(_Response.ToString, _Id)
			Return _Id
		End Function

		Public Overrides Function LoadByParent(ByVal tableId As Enums.TableId, ByVal recordId As Integer) As GartaNiaObjectList(Of Model.Users.Phone)
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)

			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Phone_Model_LoadByParent, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			Dim _List As New GartaNiaObjectList(Of Model.Users.Phone)
			' Rebuilds the list from the response text, using the provider's Phone member cast to
			' ProviderBase(Of Phone) as the provider of the items.
			Return GartaNiaObjectList(Of Model.Users.Phone).FromXmlString(CType(Me.Provider.Phone, ProviderBase(Of Model.Users.Phone)), _Response.ToString)
		End Function

		Public Overrides Function LoadPrimaryByContactId(ByVal recordId As Integer, ByVal tableId As Enums.TableId) As Model.Users.Phone
			Dim _Request As New Provider.Request

			_Request.Parameters.Add("TableId", tableId)
			_Request.Parameters.Add("RecordId", recordId)

			' Sends the same TableId and RecordId parameters as LoadByParent.
			Dim _Response As Provider.Response = Me.WebServiceProvider.Execute(Enums.Job.Phone_Model_LoadByParent, _Request)

			If _Response.ServerReturnedNull = True Then Return Nothing
			' The answer is read as one XML element and turned into a single Phone with FromXml.
			Return Model.Users.Phone.FromXml(Me.Provider, _Response.ToXmlElement)
		End Function

		Public Overrides Function LoadByIdList(userIdList As String, tableId As Enums.TableId) As GartaNiaObjectList(Of Model.Users.Phone)

		End Function

#End Region

	End Class
End Namespace
