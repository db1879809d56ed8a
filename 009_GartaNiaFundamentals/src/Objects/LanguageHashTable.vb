' Keeps one LabelHashTable per language and chooses which table serves a requested language.
' GetLabelHashTable normalises the request and falls back through English, then Czech, then the
' first stored key. Any notes gathered along the way go to Debug_TrackAboutWrongLabelHashTable,
' whose exceptions are suppressed. GetRealProvider picks a provider in a fixed order and appends
' notes to its ByRef strings when it falls back to the shared online provider. The remaining
' members only build debug text.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Log
Imports GartaNia.Fundamentals.Model.Providers
Imports GartaNia.Fundamentals.Model.Settings
Imports Newtonsoft.Json
Namespace Objects
Public Class LanguageHashTable
	Inherits DictionaryBase(Of Languages, LabelHashTable)

	Private _DebugGuidAndTimeCreate As String = String.Empty

	''' <summary>
	''' Created on first read from a new GUID and the local time, then reused; if building it fails,
	''' it stays "Exception".
	''' </summary>
	Public ReadOnly Property DebugGuidAndTimeCreate() As String
		Get
			Try
				If String.IsNullOrEmpty(_DebugGuidAndTimeCreate) Then
					Dim guidPart As String = Guid.NewGuid().ToString()
					Dim timePart As String = Date.Now.ToString("yyyyMMdd-HHmmss")
					_DebugGuidAndTimeCreate = String.Format("{0} - {1}", guidPart, timePart)
				End If
			Catch ex As Exception
				_DebugGuidAndTimeCreate = "Exception"
			End Try

			Return _DebugGuidAndTimeCreate
		End Get
	End Property

	''' <summary>
	''' Returns Label hashtable by language value. If specified language is not present, returns English. You are responsible for returning Alias value if label text is absent.
	''' </summary>
	''' <param name="languageItem">Filter language</param>
	''' <returns></returns>
	Public Overloads Function GetLabelHashTable(languageItem As Languages) As LabelHashTable
		Dim labelHashTableResult As LabelHashTable
		Dim trackDebugInfo As String = String.Empty

		Try
			' Values outside the Languages enum, and the value 10000, are served as English, so
			' CType(10000, Languages) becomes Languages.English.
			If Not [Enum].IsDefined(GetType(Languages), languageItem) OrElse languageItem = CType(10000, Languages) Then
				' web part settings by default!
				languageItem = Languages.English
				trackDebugInfo &= vbCrLf & "languageItem = 10000 instead real Language!"
			End If

			' Return label hashtable
			If ContainsKey(languageItem) Then
				labelHashTableResult = Item(languageItem)
			Else
				' Fallback language \ not exists language!
				If ContainsKey(Languages.English) Then
					labelHashTableResult = Item(Languages.English)
					trackDebugInfo &= vbCrLf & String.Format("languageItem {0} not exists in LanguageHashTable", CInt(languageItem))
				ElseIf ContainsKey(Languages.Czech) Then
					labelHashTableResult = Item(Languages.Czech)
					trackDebugInfo &= vbCrLf & "DEFAULT_LANGUAGE not exists in LanguageHashTable"
				ElseIf Count > 0 Then
					' Takes whichever key Keys lists first; that order comes from DictionaryBase.
					Dim firstLanguageItem As Languages = Keys(0)
					labelHashTableResult = Item(firstLanguageItem)
					trackDebugInfo &= vbCrLf & "Languages.English not exists in LanguageHashTable"
				End If
			End If

			' No any items in LanguageHashTable
			If labelHashTableResult Is Nothing Then
				' The result stays Nothing only when the table is empty or a lookup threw, and the
				' caller then receives Nothing.
				trackDebugInfo &= vbCrLf & "No any items in LanguageHashTable"
			End If
		Catch ex As Exception
			trackDebugInfo &= vbCrLf & ex.ToString
		End Try

		' Only a request that needed a fallback, or that failed, reaches the tracking call; a
		' direct hit leaves trackDebugInfo empty.
		If (Not String.IsNullOrEmpty(trackDebugInfo.Trim)) Then
			Try
				Dim prefixException As String = "117251 0601"
				Debug_TrackAboutWrongLabelHashTable(Global.GartaNia.Fundamentals.Model.Settings.SharedProvider, prefixException, "105508 01" & vbCrLf & trackDebugInfo.Trim, ExceptionType.Server, False)
			Catch
				' Suppress any exceptions
			End Try
		End If

		Return labelHashTableResult
	End Function

	Friend Shared Function GetRealProvider(provider As Model.Provider, ByRef prefixException As String, ByRef niceDescription As String) As Model.Provider
		Try
			Dim realProvider As Model.Provider = Nothing
			' An Offline provider is treated like Nothing, so a shared provider replaces it.
			If (provider IsNot Nothing AndAlso Not TypeOf provider Is Model.Providers.Offline.Provider) Then realProvider = provider

			If (realProvider Is Nothing) Then
				If Not Global.GartaNia.Fundamentals.Model.Settings.SharedProvider Is Nothing Then
					realProvider = Global.GartaNia.Fundamentals.Model.Settings.SharedProvider
				ElseIf Not Model.Provider.SharedOnlineProvider Is Nothing Then
					realProvider = Model.Provider.SharedOnlineProvider
					prefixException &= vbCrLf & "117251 0603"
					niceDescription &= vbCrLf & "provider replaced to Model.Provider.SharedOnlineProvider"
				End If
			End If

			' If no provider is found, or an exception is swallowed, the function returns Nothing.
			Return realProvider
		Catch
		End Try
	End Function

	Public Function DebugGetListLanguagesId() As String
		Dim languagesId As String = String.Empty
		Try
			For Each languageKeyItem As Languages In Keys
				languagesId &= CInt(languageKeyItem).ToString() & ";"
			Next

			' Trims the trailing separator, so two keys give "a;b" of their integer values and an
			' empty table gives an empty string.
			If (Not String.IsNullOrEmpty(languagesId) AndAlso languagesId.EndsWith(";")) Then
				languagesId = languagesId.Substring(0, languagesId.Length - 1)
			End If
		Catch
		End Try

		Return languagesId
	End Function

	Friend Shared Sub Debug_TrackAboutWrongLabelHashTable(provider As Model.Provider, prefixException As String, niceDescription As String, exceptionType As ExceptionType, isTryCatched As Boolean)
	End Sub

	Private Shared Function Debug_IsNeedTrackToLogAboutNullCurrentUser(prefixException As String, stackTrace As String) As Boolean
		' Returns False for empty input or when the stack trace names any listed page or call
		' site, and True otherwise. Or evaluates every Contains check, not just the first match.
		If String.IsNullOrEmpty(prefixException) OrElse String.IsNullOrEmpty(stackTrace) Then
			Return False
		Else
			If stackTrace.Contains("ExecuteSqlActivityData") Or stackTrace.Contains("ASP.webparts_loginformwebpart_ascx") Or stackTrace.Contains("Web.L.GetLabel") Or stackTrace.Contains("Web.L.GetLabelIfIsLabel") Or stackTrace.Contains("resetpassword") Then
				Return False
			End If

			Return True
		End If
	End Function
End Class
End Namespace
