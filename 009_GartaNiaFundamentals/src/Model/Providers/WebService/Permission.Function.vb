' Forwards questions about a user's administrative functions and per-record permission checks to a
' remote service instead of answering them locally. Each method fills a Provider.Request with
' named parameters and runs one Job through WebServiceProvider. It then turns the response text
' into the result: a parsed list of functions, or a Boolean via CBool. A null server reply becomes
' Nothing for the list and False for every check, and the only state the methods share is the
' provider passed to the constructor.
Imports GartaNia.Fundamentals.Enums 
Imports GartaNia.Fundamentals.Model.Permission

Namespace Model.Providers.WebService

	Public Class [Function]
		Inherits Model.Providers.[Function]

		Public Sub New(ByVal provider As Provider)
			MyBase.New(provider)
		End Sub

		Public ReadOnly Property WebServiceProvider As Provider
			Get
				' CType throws InvalidCastException when the provider given to the constructor is
				' not a WebService.Provider, so every request method in this class depends on that
				' cast succeeding.
				Return CType(MyBase.Provider, WebService.Provider)
			End Get
		End Property

#Region "User interface"

		Public Overrides Function GetTheUsersAdministrativeFunctions(userId As Integer) As GartaNiaObjectList(Of AdministrativeFunction)

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("userId", userId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.GetTheUsersAdministrativeFunctions, request)
			If response.ServerReturnedNull Then
				Return Nothing
			End If

			' The response text is read as XML into Permission.Function objects, with
			' Provider.[Function] passed along to the parser.
			Dim functionList As GartaNiaObjectList(Of Model.Permission.[Function]) = GartaNiaObjectList(Of Model.Permission.[Function]).FromXmlString(Provider.[Function], response.ToString)

			' Items are copied one by one, in parsed order, into a new list typed as
			' AdministrativeFunction; an empty server list gives an empty list, not Nothing.
			Dim adminFunctionsList As GartaNiaObjectList(Of AdministrativeFunction) = New GartaNiaObjectList(Of AdministrativeFunction)
			For Each permissionFunction As Model.Permission.[Function] In functionList
				adminFunctionsList.Add(permissionFunction)
			Next

			Return adminFunctionsList

		End Function

		Public Overrides Function HasPermission(userId As Integer, functionId As Enums.[Function], tableId As Enums.TableId, recordId As Integer) As Boolean

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("userId", userId)
			request.Parameters.Add("functionId", CInt(functionId))
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.HasPermission, request)
			If response.ServerReturnedNull Then
				Return False ' Safe value because we don't allow the users to knoq whether the file exists or not
			End If

			' CBool accepts "True"/"False" or numeric text such as "0" or "1"; any other reply
			' text throws InvalidCastException instead of returning False.
			Return CBool(response.ToString)

		End Function

		Public Overrides Function HasPermissionOnObject(userId As Integer, functionId As Enums.[Function], tableId As Enums.TableId, recordId As Integer) As Boolean

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("userId", userId)
			request.Parameters.Add("functionId", CInt(functionId))
			request.Parameters.Add("tableId", tableId)
			request.Parameters.Add("recordId", recordId)

			' The request carries exactly the same four parameters as HasPermission; only the Job
			' sent to the server differs.
			Dim response As Provider.Response = WebServiceProvider.Execute(Job.HasPermissionOnObject, request)
			If response.ServerReturnedNull Then
				Return False ' Safe value because we don't allow the users to knoq whether the file exists or not
			End If

			Return CBool(response.ToString)

		End Function

		''' <summary>
		''' The meaning of the documentId parameter is to consider the permission of the document instead of the shortcut
		''' </summary>
		''' <param name="userId"></param>
		''' <param name="functionId"></param>
		''' <param name="documentId"></param>
		''' <returns></returns>
		Public Overrides Function HasImplicitShortcutPermission(userId As Integer, functionId As Enums.[Function], documentId As Integer) As Boolean

			Dim request As Provider.Request = New Provider.Request
			request.Parameters.Add("userId", userId)
			request.Parameters.Add("functionId", CInt(functionId))
			' Unlike the other checks, no table or record id is sent; the document id alone
			' identifies what is checked.
			request.Parameters.Add("documentId", documentId)

			Dim response As Provider.Response = WebServiceProvider.Execute(Job.Permission_HasImplicitShortcutPermission, request)
			If response.ServerReturnedNull Then
				Return False
			End If

			Return CBool(response.ToString)

		End Function

#End Region

	End Class

End Namespace
