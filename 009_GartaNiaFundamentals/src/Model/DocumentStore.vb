' Describes a place where document files are stored: a path and alias, a store type, account
' credentials, a URL and a name. It also builds and caches the naming object that generates
' document names for that store. The default Naming properties resolve a Document and a
' NumberSeries on first use, call DocumentNamingBase.GetDocumentNaming with the Year scheme, and
' keep the result in _Naming until ClearNaming is called. The shared methods delegate loading,
' saving, deleting and validation to provider.DocumentStore. The XML methods round-trip all stored
' fields, including Password and FixedStorePath.
Imports GartaNia.Fundamentals.Constants
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.XmlUtil
Imports GartaNia.Fundamentals.Model.DocumentNaming

Namespace Model
	Public Class DocumentStore
		Inherits GartaNiaObject

#Region " Primitive properties "

		Public Property Id As Integer
		''' <summary>
		''' The auto-property's hidden backing field is _Document, which the constructor and Naming
		''' read and fill directly. Setting Document therefore also decides which document Naming
		''' uses.
		''' </summary>
		Public Property Document As Document

		''' <summary>
		''' Its backing field _NumberSeries is likewise shared with Naming; a value set here before
		''' the first Naming call is used instead of one being looked up.
		''' </summary>
		Public Property NumberSeries As NumberSeries

		Public Const PathMaxLength As Integer = 255
		Private _Path As String

		Public Property Path As String
			Get
				Return _Path
			End Get
			Set(value As String)
				_Path = value
			End Set
		End Property

		Public ReadOnly Property PathAndAlias() As String
			Get
				' Joins _Path and _Alias through the project's Combine helper; the remaining slots
				' are passed Nothing.
				Return Functions.IO.Path.Combine(_Path, _Alias, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing)
			End Get
		End Property

		Public Const AliasMaxLength As Integer = 30
		Private _Alias As String

		Public Property [Alias]() As String
			Get
				Return _Alias
			End Get
			Set(value As String)
				_Alias = value
			End Set
		End Property

		Public Property Type() As DocumentStoreType

		Public Const UserNameMaxLength As Integer = 50
		Private _UserName As String

		Public Property UserName() As String
			Get
				Return _UserName
			End Get
			Set(value As String)
				_UserName = value
			End Set
		End Property


		Public Const DomainMaxLength As Integer = 50
		Private _Domain As String

		Public Property Domain() As String
			Get
				Return _Domain
			End Get
			Set(value As String)
				_Domain = value
			End Set
		End Property

		Public ReadOnly Property UserDomainAndAccount() As String
			Get
				' For example, Domain "CORP" and UserName "jdoe" give "CORP\jdoe". An empty or
				' Nothing Domain gives just "jdoe".
				If String.IsNullOrEmpty(Domain) Then
					Return UserName
				End If
				Return Domain & "\" & UserName
			End Get
		End Property

		Public Const PasswordMaxLength As Integer = 50
		Public Const PasswordEncryptedMaxLength As Integer = 370  ' 50 before encryption.
		Private _Password As String

		Public Property Password() As String
			Get
				Return _Password
			End Get
			Set(value As String)
				_Password = value
			End Set
		End Property

		Public Const UrlMaxLength As Integer = 255
		Private _Url As String

		Public Property Url() As String
			Get
				Return _Url
			End Get
			Set(value As String)
				_Url = value
			End Set
		End Property

		Public Const NameMaxLength As Integer = 255
		Private _name As String

		Public Property Name As String
			Get
				Return _name
			End Get
			Set(value As String)
				_name = value
			End Set
		End Property

#End Region

#Region " Methods "

		Public Shared Function Create(provider As Provider) As DocumentStore
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return New DocumentStore(provider)
		End Function

		Public Shared Function Create(provider As Provider, document As Document, numberSeries As NumberSeries) As DocumentStore
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return New DocumentStore(provider, document, numberSeries)
		End Function

		Public Shared Function LoadById(provider As Provider, documentStoreId As Integer) As DocumentStore
			' An id of 0 returns Nothing before the provider is checked, so LoadById(Nothing, 0)
			' does not throw. Only negative ids reach the range exception.
			If documentStoreId = 0 Then Return Nothing

			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
			If documentStoreId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(documentStoreId), documentStoreId, "The parameter have a value above 0")

			Return provider.DocumentStore.LoadById(documentStoreId)
		End Function

		Public Shared Function LoadByIdWithoutPassword(provider As Provider, documentStoreId As Integer) As DocumentStore
			If documentStoreId = 0 Then Return Nothing
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))
			If documentStoreId <= 0 Then Throw New ArgumentOutOfRangeException(NameOf(documentStoreId), documentStoreId, "The parameter have a value above 0")

			Return provider.DocumentStore.LoadByIdWithoutPassword(documentStoreId)
		End Function

#Region " Naming "
		''' <summary>
		''' Drops the cached naming so the next Naming call rebuilds it from the current document,
		''' number series and arguments.
		''' </summary>
		Public Sub ClearNaming()
			_Naming = Nothing
		End Sub

		Private _Naming As DocumentNaming.DocumentNamingBase

		''' <summary>
		''' This is a lazy cache. The first call resolves the document and number series and builds
		''' the naming. Later calls ignore documentId and importToMailList and return the same
		''' object, only updating its action type. Call ClearNaming before switching to another
		''' document.
		''' </summary>
		Default Public ReadOnly Property Naming(actionType As ActionType, documentId As Integer, Optional importToMailList As Boolean = False) As DocumentNaming.DocumentNamingBase
			Get
				If _Naming Is Nothing Then
					' The document is loaded only if none was supplied through the constructor or
					' the Document property. The seven False arguments are passed to
					' Document.LoadById as given.
					If _Document Is Nothing Then _Document = Model.Document.LoadById(Provider, documentId, False, False, False, False, False, False, False)
					If _Document Is Nothing Then
						Throw New Exception("Internal variable _Document is not set")
					End If

					' A daily mail, or a document with an agenda item, that has no file (FileId 0
					' or less) uses the series from the CaseHandlingLastNumberSeriesId user
					' setting. This applies only when no series is already set.
					If (_Document.IsDailyMail AndAlso _Document.FileId <= 0) OrElse (_Document.AgendaItemId > 0 AndAlso _Document.FileId <= 0) Then
						' Daily Mail does not have a number series.
						' No reg.no = no number series.
						If _NumberSeries Is Nothing Then
							Dim numberSeriesId As Integer = CInt(Settings.AllSettings(Setting.SettingEnum.CaseHandlingLastNumberSeriesId).Value(Setting.TypeSetting.UserSetting, False))
							_NumberSeries = Model.NumberSeries.LoadById(Provider, numberSeriesId)
						End If
					ElseIf _Document.Type = Enums.DocumentType.Template Then
						If _NumberSeries Is Nothing Then
							_NumberSeries = Model.NumberSeries.GetTemplateNumberSeries(Provider)
						End If
						If _NumberSeries Is Nothing Then
							Throw New Exception("NuberSeries for Templates not set")
						End If
					Else
						' For a mail-list import, the Else branch always reloads the series from
						' the user setting, replacing any series already set.
						If Not importToMailList Then 'Import to Mail List dont need number series
							If _NumberSeries Is Nothing Then
								If _Document.Type = Enums.DocumentType.Template Then
									_NumberSeries = Model.NumberSeries.GetTemplateNumberSeries(Provider)
								ElseIf _Document IsNot Nothing AndAlso _Document.FileId > 0 Then
									' File exists. Therefore we get a number series based on file type. 
									Dim currentFile As File = File.LoadById(Provider, _Document.FileId, False, False, True, True, False, False)
									' For example, a document with FileId 12 loads file 12, and
									' the document series id of that file's FileType becomes the
									' series.
									_NumberSeries = Model.NumberSeries.LoadById(Provider, currentFile.FileType.DocumentNumberSeriesId)
								Else
									' The document is an E-mail via phone. 
									Dim numberSeriesId As Integer = CInt(Settings.AllSettings(Setting.SettingEnum.CaseHandlingLastNumberSeriesId).Value(Setting.TypeSetting.UserSetting, False))
									_NumberSeries = Model.NumberSeries.LoadById(Provider, numberSeriesId)
								End If
							End If
						Else
							Dim numberSeriesId As Integer = CInt(Settings.AllSettings(Setting.SettingEnum.CaseHandlingLastNumberSeriesId).Value(Setting.TypeSetting.UserSetting, False))
							_NumberSeries = Model.NumberSeries.LoadById(Provider, numberSeriesId)
						End If
					End If

					' The series loads above can return Nothing, for example for an unknown
					' setting id. That case ends here instead of reaching GetDocumentNaming.
					If _NumberSeries Is Nothing Then
						Throw New Exception("Internal variable _NumberSeries is not set")
					End If

					' Versions are passed as 0, 0 in this overload; the overload below passes real
					' major and minor versions.
					_Naming = DocumentNamingBase.GetDocumentNaming(Provider, Enums.DocumentNaming.Year, _Document, actionType, _NumberSeries, 0, 0)
				Else
					' The cached naming is reused, but a YearDocumentNaming whose action type
					' differs is switched to the new type. Its GeneratedDocumentName is cleared so
					' the name is generated again for that action.
					If TypeOf _Naming Is YearDocumentNaming AndAlso CType(_Naming, YearDocumentNaming).ActionType <> actionType Then
						CType(_Naming, YearDocumentNaming).ActionType = actionType
						CType(_Naming, YearDocumentNaming).GeneratedDocumentName = Nothing
					End If
				End If
				Return _Naming
			End Get
		End Property

		''' <summary>
		''' Works like the overload above, with two differences: there is no daily-mail, agenda or
		''' mail-list branch, and the given major and minor versions go into the naming when it is
		''' first built.
		''' </summary>
		Default Public ReadOnly Property Naming(actionType As ActionType, documentId As Integer, currentMajorVersion As Integer, currentMinorVersion As Integer) As DocumentNaming.DocumentNamingBase
			Get
				If _Naming Is Nothing Then
					If _Document Is Nothing Then _Document = Model.Document.LoadById(Provider, documentId, False, False, False, False, False, False, False)
					If _Document.Type = Enums.DocumentType.Template Then
						If _NumberSeries Is Nothing Then
							_NumberSeries = Model.NumberSeries.GetTemplateNumberSeries(Provider)
						End If
						If _NumberSeries Is Nothing Then
							Throw New Exception("NuberSeries for Templates not set")
						End If
					Else
						If _NumberSeries Is Nothing Then
							If _Document.Type = Enums.DocumentType.Template Then
								_NumberSeries = Model.NumberSeries.GetTemplateNumberSeries(Provider)
							ElseIf _Document IsNot Nothing AndAlso _Document.FileId > 0 Then
								' File exists. Therefore we get a number series based on file type. 
								Dim currentFile As File = File.LoadById(Provider, _Document.FileId, False, False, True, True, False, False)
								_NumberSeries = Model.NumberSeries.LoadById(Provider, currentFile.FileType.DocumentNumberSeriesId)
							Else
								' The document is an E-mail via phone. 
								Dim numberSeriesId As Integer = CInt(Settings.AllSettings(Setting.SettingEnum.CaseHandlingLastNumberSeriesId).Value(Setting.TypeSetting.UserSetting, False))
								_NumberSeries = Model.NumberSeries.LoadById(Provider, numberSeriesId)
							End If
						End If
					End If
					If _Document Is Nothing Then
						Throw New Exception("Internal variable _Document is not set")
					End If
					If _NumberSeries Is Nothing Then
						Throw New Exception("Internal variable _NumberSeries is not set")
					End If

					' The versions matter only on the first build; a cached naming keeps the
					' versions it was created with.
					_Naming = DocumentNamingBase.GetDocumentNaming(Provider, Enums.DocumentNaming.Year, _Document, actionType, _NumberSeries, currentMajorVersion, currentMinorVersion)
				Else
					If TypeOf _Naming Is YearDocumentNaming AndAlso CType(_Naming, YearDocumentNaming).ActionType <> actionType Then
						CType(_Naming, YearDocumentNaming).ActionType = actionType
						CType(_Naming, YearDocumentNaming).GeneratedDocumentName = Nothing
					End If
				End If
				Return _Naming
			End Get
		End Property

		''' <summary>
		''' Builds the naming from the document argument and the current _NumberSeries without
		''' loading anything. Once cached, it returns the existing object unchanged, even for
		''' another document or action type.
		''' </summary>
		Default Public ReadOnly Property Naming(document As Document, actionType As ActionType, currentMajorVersion As Integer, currentMinorVersion As Integer) As DocumentNaming.DocumentNamingBase
			Get
				If _Naming Is Nothing Then
					_Naming = DocumentNamingBase.GetDocumentNaming(Provider, Enums.DocumentNaming.Year, document, actionType, _NumberSeries, currentMajorVersion, currentMinorVersion)
				End If
				Return _Naming
			End Get
		End Property
#End Region

		''' <summary>
		''' Defaults to an empty string, not Nothing. FromXml overwrites it with whatever the
		''' "fixedStorePath" attribute holds.
		''' </summary>
		Public Property FixedStorePath As String = ""

#Region " XML "

		Public Overrides Function ToXml(parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
			Dim currentElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

			SetAttribute(currentElement, "alias", [Alias])
			SetAttribute(currentElement, "domain", Domain)
			SetAttribute(currentElement, "id", Id)
			SetAttribute(currentElement, "name", [Name])
			' Password is written with whatever value the property currently holds.
			SetAttribute(currentElement, "password", Password)
			SetAttribute(currentElement, "path", Path)
			' The store type is written as its integer value; FromXml converts it back through
			' CByte.
			SetAttribute(currentElement, "type", CType(Type, Integer))
			SetAttribute(currentElement, "url", Url)
			SetAttribute(currentElement, "userName", UserName)
			SetAttribute(currentElement, "fixedStorePath", FixedStorePath)

			Return currentElement
		End Function

		Public Shared Function FromXml(provider As Provider, currentElement As System.Xml.XmlElement) As DocumentStore
			If currentElement.Name <> GetType(DocumentStore).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(DocumentStore).Name, currentElement.Name))
			End If

			' The type attribute passes through CByte, so a value outside 0–255 raises an
			' OverflowException instead of producing a DocumentStoreType.
			Return New DocumentStore(provider) With {
				.[Alias] = GetString(currentElement, "alias"),
				.Domain = GetString(currentElement, "domain"),
				.Id = GetInteger(currentElement, "id"),
				.Name = GetString(currentElement, "name"),
				.Password = GetString(currentElement, "password"),
				.Path = GetString(currentElement, "path"),
				.Type = CType(CByte(GetInteger(currentElement, "type")), DocumentStoreType),
				.Url = GetString(currentElement, "url"),
				.UserName = GetString(currentElement, "userName"),
				.FixedStorePath = GetString(currentElement, "fixedStorePath")
			}
		End Function

#End Region

		Public Shared Function InUse(provider As Provider, documentStoreId As Integer) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.InUse(documentStoreId)
		End Function

		Public Shared Function CheckName(provider As Provider, id As Integer, name As String) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.CheckName(id, name)
		End Function

		Public Shared Function Save(provider As Provider, documentStore As DocumentStore) As Integer
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.Save(documentStore)
		End Function

		Public Shared Sub Delete(provider As Provider, documentStoreId As Integer)
			' The id is checked before the provider, so a bad id throws even when provider is
			' Nothing.
			If documentStoreId <= 0 Then Throw New ArgumentOutOfRangeException("DocumentStoreId", "DocumentStoreId must be greater than 0.")
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			provider.DocumentStore.Delete(documentStoreId)
		End Sub

		Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of DocumentStore)
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.LoadAll
		End Function

		Public Shared Function Validate(provider As Provider, documentStore As DocumentStore) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.Validate(documentStore)
		End Function

		Public Shared Function ValidateHomeDirectory(provider As Provider, documentStore As DocumentStore) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.ValidateHomeDirectory(documentStore)
		End Function

		Public Shared Function ValidateAll(provider As Provider, documentStore As DocumentStore, ByRef errorList As GartaNiaObjectList(Of String)) As Boolean
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.ValidateAll(documentStore, errorList)
		End Function

		''' <summary>
		''' Turns an XML error report into messages. Each "errorEntry" element adds its "errorMsg"
		''' attribute. Text that fails to parse, or an entry without errorMsg, makes the catch add
		''' the whole errorString instead. The result is True only when errorList ends up empty.
		''' </summary>
		Public Shared Function ValidateByErrorString(errorString As String, ByRef errorList As GartaNiaObjectList(Of String)) As Boolean
			If Not String.IsNullOrEmpty(errorString) Then
				Dim xmlDoc As Xml.XmlDocument

				' errorList is ByRef, so a caller passing Nothing gets a new list back. Entries
				' already in a supplied list are kept and count toward the result.
				If errorList Is Nothing Then errorList = New GartaNiaObjectList(Of String)

				Try
					' XmlResolver is set to Nothing before InnerXml is assigned, so the text is
					' parsed without resolving external resources.
					xmlDoc = New Xml.XmlDocument With {.XmlResolver = Nothing, .InnerXml = errorString}

					Dim listOfError As Xml.XmlNodeList = xmlDoc.GetElementsByTagName("errorEntry")

					If listOfError IsNot Nothing Then
						For Each node As System.Xml.XmlElement In listOfError
							errorList.Add(node.Attributes("errorMsg").Value)
						Next
					End If
				Catch ex As Exception
					errorList.Add(errorString)
				End Try

			End If

			' An empty errorString with a Nothing or empty list returns True, while a non-empty
			' list passed in returns False even when errorString is empty.
			If errorList IsNot Nothing AndAlso errorList.Count > 0 Then
				Return False
			Else
				Return True
			End If
		End Function

		Public Shared Function GetDefault(provider As Provider) As DocumentStore
			If provider Is Nothing Then Throw New ArgumentNullException(NameOf(provider))

			Return provider.DocumentStore.GetDefault()
		End Function

		Public Function GenerateTempDocumentPath(documentExtension As String) As String
			' The extension is appended as given, so it must include its dot. For example, ".docx"
			' gives PathAndAlias\Temp\<new guid>.docx, a fresh name on each call.
			Return PathAndAlias & "\Temp\" & Guid.NewGuid.ToString() & documentExtension
		End Function

		Public Sub New()
			' Creates a store with no provider; instances built this way cannot reach
			' provider-based calls such as the Naming lookups.
			MyBase.New(Nothing)
		End Sub

		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Pre-seeds the backing fields read by Naming, so a supplied document or number series is
		''' used instead of being loaded later.
		''' </summary>
		Friend Sub New(provider As Provider, document As Document, numberSeries As NumberSeries)
			Me.New(provider)
			Me._Document = document
			Me._NumberSeries = numberSeries
		End Sub

#End Region

	End Class
End Namespace
