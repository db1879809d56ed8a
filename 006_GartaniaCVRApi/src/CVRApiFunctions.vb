' Looks up companies by CVR number or name, and production units by P-number or name, through a
' JSON search service, and turns the hits into Contact and Company objects. Each lookup builds a
' request model and passes it to CallCVRApi. CallCVRApi POSTs it with Basic authentication to the
' configured base URL plus one of two search paths, and the returned string is deserialised into a
' company or production-unit model. The URL and credentials are read lazily from admin settings
' and cached in shared fields, so every caller uses the same connection data. The contact-list
' functions make follow-up calls: unit lists re-query the parent company to flag the unit at its
' address as main, and company lookups can expand into their still-valid production units, fetched
' in batches.
Imports System.Net
Imports System.Text

Imports GartaNia.Fundamentals.Model.AddressBook
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Setting


Public Class CVRApiFunctions
	Inherits Object

#Region "[Constant]"

	''' <summary>
	''' Path appended to CVRApiUrl for company searches; production-unit searches use
	''' PUNIT_LINK_PART instead.
	''' </summary>
	Private Const CVR_LINK_PART As String = "/cvr-permanent/virksomhed/_search" 'Virksomhed
	Private Const PUNIT_LINK_PART As String = "/cvr-permanent/produktionsenhed/_search" 'P-enhed

#End Region

#Region "[Public Properties]"
	''' <summary>
	''' Shared cache for the base URL. It is only filled when the settings lookup gives a non-empty
	''' value, so a missing or empty setting is read again on every access.
	''' </summary>
	Private Shared _CVRApiUrl As String
	Public Shared ReadOnly Property CVRApiUrl As String
		Get
			If String.IsNullOrEmpty(_CVRApiUrl) Then
				Try
					' Any failure here, including a setting whose value is not a StringValue, is
					' swallowed and leaves the URL empty. An empty base makes WebRequest.Create in
					' CallCVRApi throw, which that method turns into an empty result.
					Dim setting As Setting = Settings.AllSettings(SettingEnum.CVR_REST_API_URL)
					If setting IsNot Nothing Then
						Dim settingObject As StringValue = DirectCast(setting.Value, StringValue)
						If settingObject IsNot Nothing Then
							_CVRApiUrl = settingObject.Value(TypeSetting.AdminSetting)
						End If
					End If
				Catch
					_CVRApiUrl = String.Empty
				End Try
			End If

			Return _CVRApiUrl

		End Get
	End Property

	''' <summary>
	''' Same lazy, shared caching as CVRApiUrl, applied to the user name sent in the Authorization
	''' header.
	''' </summary>
	Private Shared _CVRApiUserName As String
	Public Shared ReadOnly Property CVRApiUserName As String
		Get
			If String.IsNullOrEmpty(_CVRApiUserName) Then
				Try
					Dim setting As Setting = Settings.AllSettings(SettingEnum.CVR_User_Name)
					If setting IsNot Nothing Then
						Dim settingObject As StringValue = DirectCast(setting.Value, StringValue)
						If settingObject IsNot Nothing Then
							_CVRApiUserName = settingObject.Value(TypeSetting.AdminSetting)
						End If
					End If
				Catch
					_CVRApiUserName = String.Empty
				End Try
			End If
			Return _CVRApiUserName
		End Get
	End Property

	''' <summary>
	''' Same caching pattern, but the stored setting must be a PasswordValue; the cast throws for
	''' any other type and the password falls back to empty.
	''' </summary>
	Private Shared _CVRApiPassword As String
	Public Shared ReadOnly Property CVRApiPassword As String
		Get
			If String.IsNullOrEmpty(_CVRApiPassword) Then
				Try
					Dim setting As Setting = Settings.AllSettings(SettingEnum.CVR_Password)
					If setting IsNot Nothing Then
						Dim settingObject As PasswordValue = DirectCast(setting.Value, PasswordValue)
						If settingObject IsNot Nothing Then
							_CVRApiPassword = settingObject.Value(TypeSetting.AdminSetting)
						End If
					End If
				Catch
					_CVRApiPassword = String.Empty
				End Try
			End If
			Return _CVRApiPassword
		End Get
	End Property

#End Region

#Region "[Get CVR]"

	''' <summary>
	''' Exact search by company number against the company path. When CallCVRApi fails it returns an
	''' empty string, so callers must cope with whatever Deserialize gives for that; they all check
	''' for Nothing.
	''' </summary>
	Public Shared Function GetCVRInfo(ByVal provider As Provider, ByVal cvrNumber As String) As JSON_functions.JsonModel.CVR.CVRResponseBase
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.CVR, cvrNumber)
		Return JSON_functions.JsonModel.CVR.CVRModel.Deserialize(CallCVRApi(provider, requestModel, CVR_LINK_PART))
	End Function

	''' <summary>
	''' Callers pass a name that has already been cleaned and joined with AND, so the service
	''' receives a conjunctive search.
	''' </summary>
	Public Shared Function GetCVRInfoByName(ByVal provider As Provider, ByVal name As String) As JSON_functions.JsonModel.CVR.CVRResponseBase
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.CVRName, name)
		Return JSON_functions.JsonModel.CVR.CVRModel.Deserialize(CallCVRApi(provider, requestModel, CVR_LINK_PART))
	End Function

#End Region

#Region "[Get Punit]"

	''' <summary>
	''' Sends several P-numbers in one request; GetContactListByCVR uses this with up to 100 numbers
	''' at a time.
	''' </summary>
	Public Shared Function GetPUnitInfo(ByVal provider As Provider, ByVal pNumbers() As String) As JSON_functions.JsonModel.CVR.CVRResponseBase
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.PUnit, pNumbers)
		Return JSON_functions.JsonModel.CVR.PUnitModel.Deserialize(CallCVRApi(provider, requestModel, PUNIT_LINK_PART))
	End Function

	Public Shared Function GetPUnitInfoByCVR(ByVal provider As Provider, ByVal pNumber As String) As JSON_functions.JsonModel.CVR.CVRResponseBase
		' This sends a CVR-type request to the production-unit path, so units are matched
		' by company number rather than unit number.
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.CVR, pNumber)
		Return JSON_functions.JsonModel.CVR.PUnitModel.Deserialize(CallCVRApi(provider, requestModel, PUNIT_LINK_PART))
	End Function

	''' <summary>
	''' Searches the production-unit path by name instead of by number.
	''' </summary>
	Public Shared Function GetPUnitInfoByName(ByVal provider As Provider, ByVal name As String) As JSON_functions.JsonModel.CVR.CVRResponseBase
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.PUnitName, name)
		Return JSON_functions.JsonModel.CVR.PUnitModel.Deserialize(CallCVRApi(provider, requestModel, PUNIT_LINK_PART))
	End Function

#End Region

#Region "GetContactListByCVR"
	''' <summary>
	''' Get contacts list filter by CVR number
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="cvrNumber"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByCVR(ByVal provider As Provider, ByVal cvrNumber As String, Optional includePunits As Boolean = False) As GartaNiaObjectList(Of Contact)
		' The status is not wanted here, so a throwaway local is passed only to satisfy the ByRef
		' parameter.
		Dim [nothing] As RequestResult
		Return GetContactListByCVR(provider, cvrNumber, [nothing], includePunits)
	End Function

	''' <summary>
	''' Get contacts list filter by CVR number
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="cvrNumber"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByCVR(ByVal provider As Provider, ByVal cvrNumber As String, ByRef RequestResult As RequestResult, Optional ByVal includePunits As Boolean = False) As GartaNiaObjectList(Of Contact)
		' Start from NotFound; the end of the method raises this to Success or Outdated depending
		' on the list it built.
		RequestResult = RequestResult.NotFound
		Dim contactList As New GartaNiaObjectList(Of Contact)
		'call virk api
		Dim cvrModel As JSON_functions.JsonModel.CVR.CVRModel = DirectCast(GetCVRInfo(provider, cvrNumber), JSON_functions.JsonModel.CVR.CVRModel)
		' Set when at least one unit was skipped because its end date has passed, so an empty
		' result can be reported as Outdated rather than NotFound.
		Dim hasOutdatedFetching As Boolean = False
		If cvrModel IsNot Nothing AndAlso cvrModel.hits IsNot Nothing Then

			If includePunits Then
				For Each hit As JSON_functions.JsonModel.CVR.CVRModel.Hit In cvrModel.hits.hits

					' Temporary company that holds only the register's newest location address. It
					' serves as the reference for flagging the main unit and is never added to the
					' result.
					Dim c As Company = Company.Create(provider)
					JSON_functions.JsonModel.CVR.CVRResponseBase.FillContactAddress(c, hit._source.Vrvirksomhed.virksomhedMetadata.nyesteBeliggenhedsadresse)

					Dim listPNumber As New List(Of String)
					For Each p As JSON_functions.JsonModel.CVR.CVRResponseBase.Penheder In hit._source.Vrvirksomhed.penheder
						Dim isValid As Boolean = True
						Dim endDate As Date
						' A unit counts as valid unless its period has a parseable end date before
						' today. Missing or unparseable dates count as valid. An end date of
						' yesterday skips the unit and sets hasOutdatedFetching; an end date of
						' today still passes, because the comparison is strict.
						If p.periode IsNot Nothing AndAlso Not String.IsNullOrEmpty(p.periode.gyldigTil) AndAlso Date.TryParse(p.periode.gyldigTil, endDate) Then
							If endDate < Date.Today Then
								isValid = False
							End If
						End If

						If isValid Then
							listPNumber.Add(p.pNummer.ToString())
						Else
							hasOutdatedFetching = True
						End If
					Next

					' Units are fetched in batches of at most 100 per request, always taken from
					' the front of the list until it is empty. For example, 250 valid units give
					' requests of 100, 100 and 50.
					Do While listPNumber.Count > 0
						Dim fetchList As New List(Of String)
						For index As Integer = 0 To Math.Min(100, listPNumber.Count) - 1
							fetchList.Add(listPNumber(0))
							listPNumber.RemoveAt(0)
						Next

						' The array overload also re-queries each unit's own company and may
						' already set MainCompany; the loop below then recomputes it against this
						' hit's address.
						Dim remoteInfo As GartaNiaObjectList(Of Contact) = GetContactListByPNumber(provider, fetchList.ToArray())

						If remoteInfo IsNot Nothing AndAlso remoteInfo.Count > 0 Then
							For Each remoteCompany As Company In remoteInfo
								' Only the first addresses are compared, by display text. If
								' either side has none, MainCompany stays as
								' GetContactListByPNumber left it. The requested CVR number is
								' written onto every returned unit either way.
								If c.Addresses.Count > 0 AndAlso remoteCompany.Addresses.Count > 0 Then
									If (c.Addresses(0).AddressDisplay = remoteCompany.Addresses(0).AddressDisplay) Then
										remoteCompany.MainCompany = True
									Else
										remoteCompany.MainCompany = False
									End If
								End If
								remoteCompany.CVR = cvrNumber
							Next

							contactList.AddRange(remoteInfo)
						End If
					Loop
				Next
			Else
				' Without units, each company hit becomes a contact directly.
				contactList = JSON_functions.JsonModel.CVR.CVRModel.CreateContactListFromHits(provider, cvrModel.hits.hits)
			End If

		Else
			contactList = New GartaNiaObjectList(Of Contact)

		End If

		' Success if anything was found; Outdated if nothing was found but some unit had expired;
		' otherwise NotFound. When includePunits is False, hasOutdatedFetching stays False, so the
		' result is never Outdated.
		If contactList.Count > 0 Then
			RequestResult = RequestResult.Success
		End If
		If contactList.Count = 0 Then
			If hasOutdatedFetching Then
				RequestResult = RequestResult.Outdated
			End If
		End If

		Return contactList
	End Function
#End Region

#Region "GetContactListByCVRName"
	''' <summary>
	''' Get contacts list filter by name
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="Name"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByCVRName(ByVal provider As Provider, ByVal Name As String, Optional includePunits As Boolean = False) As GartaNiaObjectList(Of Contact)
		' Sanitise the name, then turn each space into AND. For example, "Blue (North) Ltd" loses
		' its parentheses to become "Blue North Ltd", and is then sent as "Blue AND North AND
		' Ltd".
		Dim nameValue As String = StringHelperFunctions.String.RemoveIllegalXMLChars(Name)
		nameValue = RemoveSpecialCharacters(nameValue)
		nameValue = nameValue.Replace(" ", " AND ")

		Dim cvrModel As JSON_functions.JsonModel.CVR.CVRModel = DirectCast(GetCVRInfoByName(provider, nameValue), JSON_functions.JsonModel.CVR.CVRModel)

		If cvrModel IsNot Nothing AndAlso cvrModel.hits IsNot Nothing Then
			Dim contactList As New GartaNiaObjectList(Of Contact)
			' Unlike GetContactListByCVR, each valid unit is fetched with its own single-number
			' request. There is no batching, no re-check of the main flag against the hit, and no
			' status reported.
			If includePunits Then
				For Each hit As JSON_functions.JsonModel.CVR.CVRModel.Hit In cvrModel.hits.hits
					For Each p As JSON_functions.JsonModel.CVR.CVRResponseBase.Penheder In hit._source.Vrvirksomhed.penheder
						Dim isValid As Boolean = True
						Dim endDate As Date
						If p.periode IsNot Nothing AndAlso Not String.IsNullOrEmpty(p.periode.gyldigTil) AndAlso Date.TryParse(p.periode.gyldigTil, endDate) Then
							If endDate < Date.Today Then
								isValid = False
							End If
						End If

						If isValid Then
							' Goes through the overload that reports a RequestResult; that status
							' is discarded here.
							Dim remoteInfo As GartaNiaObjectList(Of Contact) = GetContactListByPNumber(provider, p.pNummer.ToString())
							If remoteInfo IsNot Nothing AndAlso remoteInfo.Count > 0 Then
								contactList.AddRange(remoteInfo)
							End If
						End If

					Next
				Next
			Else
				contactList = JSON_functions.JsonModel.CVR.CVRModel.CreateContactListFromHits(provider, cvrModel.hits.hits)
			End If
			Return contactList
		Else
			' No hits gives an empty list rather than Nothing, so callers can always count the
			' result.
			Return New GartaNiaObjectList(Of Contact)
		End If

	End Function
#End Region

#Region "GetContactListByPNumber"
	''' <summary>
	''' Get contacts list filer by pnumber
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="pNumbers"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByPNumber(ByVal provider As Provider, ByVal pNumbers() As String) As GartaNiaObjectList(Of Contact)

		' DirectCast relies on GetPUnitInfo returning a PUnitModel, which PUnitModel.Deserialize
		' produces.
		Dim pUnitModel As JSON_functions.JsonModel.CVR.PUnitModel = DirectCast(GetPUnitInfo(provider, pNumbers), JSON_functions.JsonModel.CVR.PUnitModel)
		If pUnitModel IsNot Nothing AndAlso pUnitModel.hits IsNot Nothing Then
			Dim contactList As GartaNiaObjectList(Of Contact) = JSON_functions.JsonModel.CVR.PUnitModel.CreateContactListFromHits(provider, pUnitModel.hits.hits)
			' For each unit carrying a company number, the parent company is fetched, costing one
			' extra request per unit. The unit is marked main when its first address matches the
			' company's newest location address. Every contact is assumed to be a Company, and the
			' DirectCast throws otherwise.
			For Each c As Contact In contactList
				If Not String.IsNullOrEmpty(DirectCast(c, Company).CVR) Then
					Dim cvrModel As JSON_functions.JsonModel.CVR.CVRModel = DirectCast(GetCVRInfo(provider, DirectCast(c, Company).CVR), JSON_functions.JsonModel.CVR.CVRModel)
					If cvrModel IsNot Nothing Then
						Dim mainCompany As Company = Company.Create(provider)
						' Guards the index into the first hit, since a company search can return
						' no hits or a hit without a source.
						If cvrModel.hits IsNot Nothing AndAlso cvrModel.hits.hits.Count > 0 AndAlso cvrModel.hits.hits(0)._source IsNot Nothing Then
							JSON_functions.JsonModel.CVR.CVRResponseBase.FillContactAddress(mainCompany, cvrModel.hits.hits(0)._source.Vrvirksomhed.virksomhedMetadata.nyesteBeliggenhedsadresse)

							' This only ever sets True; units that do not match keep whatever
							' MainCompany value they were created with.
							If c.Addresses.Count > 0 AndAlso mainCompany.Addresses.Count > 0 AndAlso (c.Addresses(0).AddressDisplay = mainCompany.Addresses(0).AddressDisplay) Then
								DirectCast(c, Company).MainCompany = True
							End If
						End If
					End If
				End If
			Next
			Return contactList
		Else
			Return New GartaNiaObjectList(Of Contact)
		End If

	End Function

	''' <summary>
	''' Get contacts list filer by pnumber
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="pNumber"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByPNumber(ByVal provider As Provider, ByVal pNumber As String) As GartaNiaObjectList(Of Contact)
		' Throwaway status local, passed only to fill the ByRef parameter of the overload below.
		Dim [nothing] As RequestResult
		Return GetContactListByPNumber(provider, pNumber, [nothing])
	End Function

	''' <summary>
	''' Same main-company enrichment as the array overload, for one P-number, with an outcome status
	''' as well.
	''' </summary>
	Public Shared Function GetContactListByPNumber(ByVal provider As Provider, ByVal pNumber As String, ByRef RequestResult As RequestResult) As GartaNiaObjectList(Of Contact)
		RequestResult = RequestResult.NotFound
		Dim pUnitModel As JSON_functions.JsonModel.CVR.PUnitModel = DirectCast(GetPUnitInfo(provider, New String() {pNumber}), JSON_functions.JsonModel.CVR.PUnitModel)
		If pUnitModel IsNot Nothing AndAlso pUnitModel.hits IsNot Nothing Then
			Dim contactList As GartaNiaObjectList(Of Contact) = JSON_functions.JsonModel.CVR.PUnitModel.CreateContactListFromHits(provider, pUnitModel.hits.hits)
			For Each c As Contact In contactList
				If Not String.IsNullOrEmpty(DirectCast(c, Company).CVR) Then
					Dim cvrModel As JSON_functions.JsonModel.CVR.CVRModel = DirectCast(GetCVRInfo(provider, DirectCast(c, Company).CVR), JSON_functions.JsonModel.CVR.CVRModel)
					If cvrModel IsNot Nothing Then
						Dim mainCompany As Company = Company.Create(provider)
						If cvrModel.hits IsNot Nothing AndAlso cvrModel.hits.hits.Count > 0 AndAlso cvrModel.hits.hits(0)._source IsNot Nothing Then
							JSON_functions.JsonModel.CVR.CVRResponseBase.FillContactAddress(mainCompany, cvrModel.hits.hits(0)._source.Vrvirksomhed.virksomhedMetadata.nyesteBeliggenhedsadresse)

							If c.Addresses.Count > 0 AndAlso mainCompany.Addresses.Count > 0 AndAlso (c.Addresses(0).AddressDisplay = mainCompany.Addresses(0).AddressDisplay) Then
								DirectCast(c, Company).MainCompany = True
							End If
						End If
					End If
				End If

				' Set inside the loop, so the status becomes Success as soon as at least one
				' contact exists.
				RequestResult = RequestResult.Success
			Next

			' The service returned hits but none became a contact, which is reported as Outdated
			' rather than NotFound.
			If pUnitModel.hits.hits.Count > 0 AndAlso contactList.Count = 0 Then
				RequestResult = RequestResult.Outdated
			End If
			Return contactList
		Else
			Dim [nothing] As New GartaNiaObjectList(Of Contact)
			RequestResult = RequestResult.NotFound
			Return [nothing]
		End If

	End Function

	''' <summary>
	''' Get contacts list filter by production unit's name
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="name"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Public Shared Function GetContactListByPNumberName(ByVal provider As Provider, ByVal name As String) As GartaNiaObjectList(Of Contact)
		' Unlike the company-name search, this returns an empty list without calling the service
		' when nothing remains after cleaning. For example, "(#)" cleans to an empty string.
		Dim nameValue As String = StringHelperFunctions.String.RemoveIllegalXMLChars(name)
		nameValue = RemoveSpecialCharacters(nameValue)
		If String.IsNullOrEmpty(nameValue) Then
			Return New GartaNiaObjectList(Of Contact)
		End If

		nameValue = nameValue.Replace(" ", " AND ")
		Dim pUnitModel As JSON_functions.JsonModel.CVR.PUnitModel = DirectCast(GetPUnitInfoByName(provider, nameValue), JSON_functions.JsonModel.CVR.PUnitModel)

		If pUnitModel IsNot Nothing AndAlso pUnitModel.hits IsNot Nothing Then
			Dim contactList As GartaNiaObjectList(Of Contact) = JSON_functions.JsonModel.CVR.PUnitModel.CreateContactListFromHits(provider, pUnitModel.hits.hits)
			For Each punitContact As Contact In contactList
			Next
			Return contactList
		Else
			Return New GartaNiaObjectList(Of Contact)
		End If
	End Function
#End Region

#Region "[Check CVR server API]"
	''' <summary>
	''' Tests the connection with the credentials stored in settings.
	''' </summary>
	Public Shared Function CheckServer(ByVal provider As Provider) As Boolean
		Return CheckServer(provider, CVRApiUserName, CVRApiPassword)
	End Function

	''' <summary>
	''' Lets credentials be tested before they are stored, by searching a fixed company number and
	''' treating any hit as success. Rejected credentials or an unreachable server normally raise a
	''' WebException in GetResponse, which arrives here as a VirkServiceException rather than False.
	''' </summary>
	Public Shared Function CheckServer(ByVal provider As Provider, ByVal userName As String, ByVal password As String) As Boolean
		Dim testCVR As String = "25797620"
		Dim requestModel As New JSON_functions.JsonModel.CVR.CVRAPiRequestModel(JSON_functions.JsonModel.CVR.RequestType.CVR, testCVR)
		Dim jsonData As String = CallCVRApi(provider, requestModel, CVR_LINK_PART, userName, password)
		Dim cvrModel As JSON_functions.JsonModel.CVR.CVRModel = JSON_functions.JsonModel.CVR.CVRModel.Deserialize(jsonData)

		If cvrModel IsNot Nothing AndAlso cvrModel.hits IsNot Nothing AndAlso cvrModel.hits.hits IsNot Nothing AndAlso cvrModel.hits.hits.Count > 0 Then
			Return True
		Else
			Return False
		End If
	End Function
#End Region

#Region "[Private methods]"
	''' <summary>
	''' Default overload: uses the cached credentials from settings.
	''' </summary>
	Private Shared Function CallCVRApi(ByVal provider As Provider, ByVal RequestModel As JSON_functions.JsonModel.CVR.CVRAPiRequestModel, ByVal Url2Part As String) As String
		Return CallCVRApi(provider, RequestModel, Url2Part, CVRApiUserName, CVRApiPassword)
	End Function

	''' <summary>
	''' Call out to Virk server to get CVR Or Punit data
	''' </summary>
	''' <param name="provider"></param>
	''' <param name="RequestModel"></param>
	''' <param name="Url2Part"></param>
	''' <returns></returns>
	''' <remarks></remarks>
	Private Shared Function CallCVRApi(ByVal provider As Provider, ByVal RequestModel As JSON_functions.JsonModel.CVR.CVRAPiRequestModel, ByVal Url2Part As String, ByVal userName As String, ByVal password As String) As String
		' Two failure paths: web errors are logged when a provider is given and rethrown as
		' VirkServiceException; any other error is logged and becomes an empty string.
		Try
			'=create Web request object=
			Dim httpWebRequest As HttpWebRequest = CType(WebRequest.Create(CVRApiUrl & Url2Part), HttpWebRequest)
			Dim encoding As New UTF8Encoding()

			Dim jsonData As String = String.Empty
			' Without a model there is no body, so the request keeps HttpWebRequest's default GET
			' method and a zero length.
			If RequestModel IsNot Nothing Then
				jsonData = RequestModel.Serialize()
			End If

			httpWebRequest.ContentType = "application/json"
			httpWebRequest.Headers.Add("cache-control", "no-cache")
			' HTTP Basic scheme: "user:password" is encoded as UTF-8 and then Base64.
			httpWebRequest.Headers.Add("Authorization", "Basic " + Convert.ToBase64String(Encoding.UTF8.GetBytes(String.Format("{0}:{1}", userName, password))))
			httpWebRequest.ContentLength = jsonData.Length

			If Not String.IsNullOrEmpty(jsonData) Then
				httpWebRequest.Method = "POST"
				Dim byteArray() As Byte = Encoding.UTF8.GetBytes(jsonData.ToString())
				' The length must be in bytes, not characters, because UTF-8 uses two bytes for
				' letters such as æ, ø and å. For example, "Århus" is 5 characters but 6 bytes.
				httpWebRequest.ContentLength = byteArray.Length
				' Send the request.
				Using dataStream As IO.Stream = httpWebRequest.GetRequestStream()
					dataStream.Write(byteArray, 0, byteArray.Length)
				End Using
			Else
				httpWebRequest.ContentLength = 0
			End If

			' The whole response is read into one string for the JSON deserialiser. The response is
			' closed after, so that its connection is free for the next call to the register.
			Using response As WebResponse = httpWebRequest.GetResponse(), reader As New IO.StreamReader(response.GetResponseStream())
				Return reader.ReadToEnd()
			End Using

		Catch ex As WebException
			' Records whether the exception log received this error, so the rethrown exception can
			' tell handlers not to log it again.
			Dim isLogged As Boolean = False

			If provider IsNot Nothing Then
				LogException.Log(provider, ex.ToString(), ExceptionType.CVRAPI, True)
				isLogged = True
			End If
			Dim status As Int32? = ex.Status

			' Callers can read IsLogged to avoid writing a duplicate log entry.
			Throw New VirkServiceException(ex.Message, ex, isLogged)
		Catch ex As Exception
			If provider IsNot Nothing Then
				LogException.Log(provider, ex.ToString(), ExceptionType.CVRAPI, True)
			End If
			' Non-web failures are reported as an empty response, which the Deserialize calls then
			' receive.
			Return String.Empty
		End Try
	End Function


#End Region

#Region "Check Valid"
	''' <summary>
	''' A company number is valid when it is exactly eight characters and VB's IsNumeric accepts it;
	''' surrounding spaces count toward the length.
	''' </summary>
	Public Shared Function CVR_String_CheckValid(ByVal cvrStr As String) As Boolean
		Try
			If String.IsNullOrEmpty(cvrStr) Then Return False
			If cvrStr.Length <> 8 Then Return False
			If IsNumeric(cvrStr) Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

	''' <summary>
	''' The length is checked after trimming, but IsNumeric sees the untrimmed text. So " 1234567890
	''' " passes, because IsNumeric ignores surrounding spaces.
	''' </summary>
	Public Shared Function Punit_String_CheckValid(ByVal pUnitStr As String) As Boolean
		Try
			If String.IsNullOrEmpty(pUnitStr) Then Return False
			If pUnitStr.Trim.Length <> 10 Then Return False
			If IsNumeric(pUnitStr) Then
				Return True
			Else
				Return False
			End If
		Catch ex As Exception
			Return False
		End Try
	End Function

#End Region
	''' <summary>
	''' Strips each listed character and keeps all others, such as '&amp;', '-' and '.'. A null or
	''' empty input gives an empty string, never Nothing.
	''' </summary>
	Public Shared Function RemoveSpecialCharacters(ByVal input As String) As String
		If String.IsNullOrEmpty(input) Then Return String.Empty

		Dim cleanInput As String = input
		Dim specialCharacters() As Char = New Char() {"~"c, "!"c, "@"c, "#"c, "$"c, "%"c, "^"c, "*"c, "("c, ")"c, "{"c, "}"c, "\"c, "/"c}
		For Each c As Char In specialCharacters
			cleanInput = cleanInput.Replace(c, "")
		Next
		Return cleanInput
	End Function
	''' <summary>
	''' Outcome reported through the ByRef overloads. NotFound is the starting value; Outdated means
	''' only expired or unusable units were found.
	''' </summary>
	Public Enum RequestResult
		Success = 1
		NotFound = 2
		Outdated = 3
	End Enum
	''' <summary>
	''' Raised by CallCVRApi for web-level failures. IsLogged says whether the error is already in
	''' the exception log.
	''' </summary>
	Public Class VirkServiceException
		Inherits Exception

		''' <summary>
		''' The parameterless constructor leaves IsLogged False and sets no message or inner
		''' exception.
		''' </summary>
		Public Sub New()
		End Sub
		Public Sub New(ByVal message As String, ByVal innerException As Exception, ByVal isLogged As Boolean)
			MyBase.New(message, innerException)
			Me._IsLogged = isLogged
		End Sub
		Private _IsLogged As Boolean = False
		Public ReadOnly Property IsLogged As Boolean
			Get
				Return _IsLogged
			End Get
		End Property

	End Class

End Class
