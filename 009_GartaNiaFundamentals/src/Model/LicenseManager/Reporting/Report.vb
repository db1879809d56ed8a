' Represents a report definition: its metadata, its definition text or bytes, its version and
' customer access lists and its parameter defaults. All persistence and license-server queries go
' to the Report provider reached through the Provider argument. Reports travel as XML: ToXml
' writes attributes that FromXmlString and FromXml read back, and parameter defaults are packed
' into a nested XML string. LoadAllReportHeaders merges headers fetched from the license web
' service with locally stored reports and gives each one a ReportState. Two shared caches hold the
' merged header list and a dictionary of local headers without definition text; the instance Save
' empties the dictionary so the next lookup reloads it.
#Region "Imports"

Imports System.ComponentModel
Imports System.Text
Imports System.Xml
Imports System.Linq
Imports System.Reflection
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Functions
Imports GartaNia.Fundamentals.Model.Providers
Imports Gartania.StringHelperFunctions
Imports GartaNia.Fundamentals.Model.Setting

#End Region

Namespace Model.LicenseManager.Reporting
	Public Class Report
		Inherits GartaNiaObject

		Private _ReportId As Integer
		Private _ServerReportId As Integer
		Public Const ReportNameMaxLength = 255
		Private _ReportName As String
		Public Const DescriptionMaxLength = 1000
		Private _Description As String = String.Empty
		Private _TableId As TableId = TableId.NoTable
		Private _Generic As Boolean = False
		Private _Active As Boolean = False
		Private _GenerateAtStartup As Boolean
		Private _ObjectDependent As Boolean = False
		Private _Created As System.DateTime
		Private _Created_Server As System.DateTime
		Private _LastEdited As System.DateTime
		Private _LastEdited_Server As System.DateTime
		''' <summary>
		''' Backing field shared by both cpc and Report, so writing through either name changes the
		''' other.
		''' </summary>
		Private _Report As String
		Private _ReportByteArray As Byte()
		Private _VersionIds As String = String.Empty ' string that contains id's of all versions that this report is valid for. If versionIds is empty - report is not valid for any version (should not be used)
		' If versionIds == -1 - report is valid for all versions
		Private _CustomerIds As String = String.Empty ' customer id's of all customers with access to this report
		Private _CustomerNames As String = String.Empty ' customer names in String separated by NewLine
		Private _ShowMode As ReportShowMode = ReportShowMode.ShowDependsOnParameterizing
		Public Enum ReportState
			ReadyToDownload = 1
			Downloaded = 2
			NewVersionAvailable = 3
			' New version has been uploaded to the license server and must be downloaded by the user for update.
			Local = 4
		End Enum
		''' <summary>
		''' Starts at zero, which is not a ReportState member, until LoadAllReportHeaders or a
		''' caller assigns a state.
		''' </summary>
		Private _State As ReportState
		Private _ReportTypeRelations As GartaNiaObjectList(Of ReportTypeRelation)
		''' <summary>
		''' Starts as an empty dictionary; the property getter also recreates one if FromXml or a
		''' caller stores Nothing.
		''' </summary>
		Private _ParameterDefaultValues As GartaNiaDictionary(Of String, String) = New GartaNiaDictionary(Of String, String)()

#Region "Cache"
		''' <summary>
		''' Merged server and local header list, filled once by AllReportHeadersCashe; nothing in
		''' this file resets it, so later reads return the first result whatever arguments they
		''' pass.
		''' </summary>
		Private Shared _AllReportHeadersCashe As GartaNiaObjectList(Of Report)
		''' <summary>
		''' Local report headers keyed by ReportId with cpc removed; built lazily by
		''' AllLicenseServerReportHeadersInCacheDict and set back to Nothing by the instance Save.
		''' </summary>
		Private Shared _AllLicenseServerReportHeadersInCacheDict As Dictionary(Of Integer, Report)
#End Region

		''' <summary>
		''' Friend, so code outside the assembly obtains instances through Create, FromXml or the
		''' provider loaders.
		''' </summary>
		Friend Sub New(provider As Provider)
			MyBase.New(provider)
		End Sub

		''' <summary>
		''' Empty override: calling Reload on a Report leaves every field as it is.
		''' </summary>
		Public Overrides Sub Reload()

		End Sub

		''' <summary>
		''' Throws ArgumentNullException through CheckProvider when provider is Nothing; otherwise
		''' returns a report with the field defaults (no table, not generic, inactive, empty
		''' description and id lists).
		''' </summary>
		Public Shared Function Create(provider As Provider) As Report
			CheckProvider(provider, NameOf(Create))
			Dim definition As Report = New Report(provider)
			Return definition
		End Function

		Public Property ReportId() As Integer
			Get
				Return _ReportId
			End Get
			Set(ByVal value As Integer)
				_ReportId = value
			End Set
		End Property

		Public Property ServerReportId() As Integer
			Get
				Return _ServerReportId
			End Get
			Set(ByVal Value As Integer)
				_ServerReportId = Value
			End Set
		End Property

		Public Property ReportName() As String
			Get
				Return _ReportName
			End Get
			Set(ByVal value As String)
				_ReportName = value
			End Set
		End Property

        ''' <summary>
        ''' Looks the name up through Label.GetLabel and passes the result to CutLongText with a
        ''' limit of 50 and "..." as the marker; an empty or Nothing name returns an empty string
        ''' without any lookup.
        ''' </summary>
        Public ReadOnly Property ReportDisplayName() As String
            Get
                If Not String.IsNullOrEmpty(ReportName) Then
                    Dim displayName = Label.GetLabel(ReportName, Provider)
                    displayName = Global.Gartania.StringHelperFunctions.String.CutLongText(displayName, 50, "...")
                    Return displayName
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        Public Property Description() As String
			Get
				Return _Description
			End Get
			Set(ByVal value As String)
				_Description = value
			End Set
		End Property

		Public Property TableId() As TableId
			Get
				Return _TableId
			End Get
			Set(ByVal value As TableId)
				_TableId = value
			End Set
		End Property

		''' <summary>
		''' Maps only three table ids to node types: Candidate to Candidate, SearchProfile to
		''' SearchProfile and SearchProfileUser to User; every other TableId, including NoTable,
		''' gives NodeType.None.
		''' </summary>
		Public ReadOnly Property NodeType As GartaNia.Fundamentals.Enums.NodeType
			Get
				Dim enodeType As GartaNia.Fundamentals.Enums.NodeType = Nothing
				Select Case TableId
					Case TableId.Candidate
						enodeType = NodeType.Candidate
					Case TableId.SearchProfile
						enodeType = NodeType.SearchProfile
					Case TableId.SearchProfileUser
						enodeType = NodeType.User
					Case Else
						enodeType = NodeType.None
				End Select
				Return enodeType
			End Get
		End Property

		''' <summary>
		''' Turning Generic on also empties CustomerIds, so a generic report carries no customer
		''' list; turning it off leaves CustomerIds untouched. Code that sets both must set Generic
		''' first, as FromXml and CopyProperties do.
		''' </summary>
		Public Property Generic() As Boolean
			Get
				Return _Generic
			End Get
			Set(ByVal value As Boolean)
				_Generic = value
				If _Generic Then
					CustomerIds = String.Empty
				End If
			End Set
		End Property

		Public Property Active() As Boolean
			Get
				Return _Active
			End Get
			Set(ByVal value As Boolean)
				_Active = value
			End Set
		End Property

		Public Property GenerateAtStartup() As Boolean
			Get
				Return _GenerateAtStartup
			End Get
			Set(ByVal Value As Boolean)
				_GenerateAtStartup = Value
			End Set
		End Property

		Public Property ObjectDependent() As Boolean
			Get
				Return _ObjectDependent
			End Get
			Set(ByVal value As Boolean)
				_ObjectDependent = value
			End Set
		End Property

		Public Property Created() As System.DateTime
			Get
				Return _Created
			End Get
			Set(ByVal value As System.DateTime)
				_Created = value
			End Set
		End Property

		''' <summary>
		''' Created is kept in universal time and this wrapper converts on each read and write; the
		''' same pattern repeats in the other three _LocalTime properties below.
		''' </summary>
		Public Property Created_LocalTime() As System.DateTime
			Get
				Return Created.ToLocalTime()
			End Get
			Set(value As System.DateTime)
				Created = value.ToUniversalTime()
			End Set
		End Property

		''' <summary>
		''' Server-side creation time, set by LoadAllReportHeaders when the server copy is newer;
		''' neither ToXml nor FromXml carries it.
		''' </summary>
		Public Property Created_Server() As System.DateTime
			Get
				Return _Created_Server
			End Get
			Set(value As System.DateTime)
				_Created_Server = value
			End Set
		End Property

		Public Property Created_Server_LocalTime() As System.DateTime
			Get
				Return Created_Server.ToLocalTime()
			End Get
			Set(value As System.DateTime)
				Created_Server = value.ToUniversalTime()
			End Set
		End Property

		Public Property LastEdited() As System.DateTime
			Get
				Return _LastEdited
			End Get
			Set(ByVal value As System.DateTime)
				_LastEdited = value
			End Set
		End Property

		Public Property LastEdited_LocalTime() As System.DateTime
			Get
				Return LastEdited.ToLocalTime()
			End Get
			Set(value As System.DateTime)
				LastEdited = value.ToUniversalTime()
			End Set
		End Property

		Public Property LastEdited_Server() As System.DateTime
			Get
				Return _LastEdited_Server
			End Get
			Set(value As System.DateTime)
				_LastEdited_Server = value
			End Set
		End Property

		Public Property LastEdited_Server_LocalTime() As System.DateTime
			Get
				Return LastEdited_Server.ToLocalTime()
			End Get
			Set(value As System.DateTime)
				LastEdited_Server = value.ToUniversalTime()
			End Set
		End Property

		Public Property cpc() As String
			Get
				Return _Report
			End Get
			Set(ByVal value As String)
				_Report = value
			End Set
		End Property

		''' <summary>The report definition text kept in cpc, under the name the providers use.</summary>
		Public Property Report() As String
			Get
				Return _Report
			End Get
			Set(ByVal value As String)
				_Report = value
			End Set
		End Property

		Public Property ReportByteArray As Byte()
			Get
				Return _ReportByteArray
			End Get
			Set(Value As Byte())
				_ReportByteArray = Value
			End Set
		End Property

		''' <summary>
		''' True only when there is neither definition text nor a byte array; an empty array still
		''' counts as content because only Nothing is tested.
		''' </summary>
		Public ReadOnly Property ReportContentIsEmpty As Boolean
			Get
				Return String.IsNullOrEmpty(cpc) AndAlso ReportByteArray Is Nothing
			End Get
		End Property

		Public Property VersionIds() As String
			Get
				Return _VersionIds
			End Get
			Set(ByVal value As String)
				_VersionIds = value
			End Set
		End Property

		Public Property CustomerIds() As String
			Get
				Return _CustomerIds
			End Get
			Set(ByVal value As String)
				_CustomerIds = value
			End Set
		End Property

		Public Property CustomerNames() As String
			Get
				Return _CustomerNames
			End Get
			Set(value As String)
				_CustomerNames = value
			End Set
		End Property

		REM Used to show which versions report can be used in (see VersionIds description for details)
		Public ReadOnly Property VersionNamesString() As String
			Get
				' Builds one line per version name. An empty id string gives "" and a list of
				' exactly one -1 gives "All versions". Otherwise each id is looked up in the
				' version cache, unknown ids are dropped and the rest are sorted by
				' LongValueOfVersion. For "3,1" with both versions cached, the two names come out
				' ordered by LongValueOfVersion, each followed by a newline; "-1,2" is not treated
				' as all versions because the list has two entries.
				If String.IsNullOrEmpty(VersionIds) Then Return String.Empty
				Dim versionIdsCollection As GartaNiaObjectList(Of Integer) = Converter.StringToIntegerList(VersionIds, ",")
				If versionIdsCollection Is Nothing OrElse versionIdsCollection.Count = 0 Then Return String.Empty
				If versionIdsCollection.Count = 1 And versionIdsCollection.Item(0) = -1 Then Return "All versions"
				Dim versionNamesList As New List(Of Version)
				For Each versionId As Integer In versionIdsCollection
					Dim vers = Version.VersionInCacheByVersionId(Provider, versionId)
					If vers IsNot Nothing Then versionNamesList.Add(vers)
				Next
				If versionNamesList IsNot Nothing AndAlso versionNamesList.Count > 0 Then
					' Sorting uses VersionComparer, so the order follows LongValueOfVersion rather
					' than the alphabetical order of the names.
					versionNamesList.Sort(AddressOf VersionComparer)
				End If
				Dim tempBuilder As New StringBuilder
				For Each currentVersion As Version In versionNamesList
					If currentVersion IsNot Nothing AndAlso
					Not String.IsNullOrEmpty(currentVersion.VersionName) Then
						tempBuilder.AppendLine(currentVersion.VersionName)
					End If
				Next
				Return tempBuilder.ToString()
			End Get
		End Property

		Public Property ShowMode() As ReportShowMode
			Get
				Return _ShowMode
			End Get
			Set(ByVal value As ReportShowMode)
				_ShowMode = value
			End Set
		End Property

		''' <summary>
		''' Ascending by LongValueOfVersion; both arguments must be non-Nothing, which holds because
		''' only versions found in the cache reach the list.
		''' </summary>
		Private Function VersionComparer(x As Version, y As Version) As Integer
			Return x.LongValueOfVersion.CompareTo(y.LongValueOfVersion)
		End Function

		Public ReadOnly Property CustomerNamesString() As String
			Get
				' With no customer ids, a generic report states access for all customers and a
				' non-generic one gives an empty string; since setting Generic clears CustomerIds,
				' a generic report normally takes this first branch.
				If String.IsNullOrEmpty(CustomerIds) Then
					If Generic Then Return "Access is granted to all existing customers"
					Return String.Empty
				End If
				Dim companyIdsCollection As GartaNiaObjectList(Of Integer) = Converter.StringToIntegerList(CustomerIds, ",")
				If companyIdsCollection Is Nothing OrElse companyIdsCollection.Count = 0 Then Return String.Empty
				' A single -1 id also means all customers. Otherwise the names of customers found
				' in the cache are collected, with unknown ids and blank names dropped, then
				' sorted with the default string comparer and joined one per line.
				If companyIdsCollection.Count = 1 And companyIdsCollection.Item(0) = -1 Then Return "Access is granted to all existing customers"
				Dim companyNamesList As New List(Of String)
				For Each companyId As Integer In companyIdsCollection
					Dim currentCustomer = Customer.CustomerInCacheByCustomerId(Provider, companyId)
					If Not currentCustomer Is Nothing AndAlso Not String.IsNullOrEmpty(currentCustomer.Name) Then companyNamesList.Add(currentCustomer.Name)
				Next
				Dim tempBuilder As New StringBuilder
				If companyNamesList IsNot Nothing AndAlso companyNamesList.Count > 0 Then
					companyNamesList.Sort()
					For Each customerName As String In companyNamesList
						tempBuilder.AppendLine(customerName)
					Next
				End If
				Return tempBuilder.ToString()
			End Get
		End Property

		Public Property State() As ReportState
			Get
				Return _State
			End Get
			Set(ByVal value As ReportState)
				_State = value
			End Set
		End Property

		Public ReadOnly Property StateToString() As String
			Get
				' States outside the four members, including the zero default of an unset _State,
				' fall through the Select, and the property then returns Nothing.
				Select Case _State
					Case ReportState.Downloaded
						Return Label.GetLabel("@Report_Downloaded")
					Case ReportState.NewVersionAvailable
						Return Label.GetLabel("@Report_NewVersionAvailable")
					Case ReportState.ReadyToDownload
						Return Label.GetLabel("@Report_ReadyToDownload")
					Case ReportState.Local
						Return Label.GetLabel("@Report_LocalReport")
				End Select
			End Get
		End Property

		Public Property ReportTypeRelations() As GartaNiaObjectList(Of ReportTypeRelation)
			Get
				' Loads the relations for the current ReportId from the provider the first time
				' they are read; assigning Nothing makes the next read load them again. FromXml
				' fills the field directly, so deserialized reports do not reach the provider
				' here.
				If _ReportTypeRelations Is Nothing Then
					_ReportTypeRelations = ReportTypeRelation.LoadByReportId(Provider, ReportId)
				End If
				Return _ReportTypeRelations
			End Get
			Set(value As GartaNiaObjectList(Of ReportTypeRelation))
				_ReportTypeRelations = value
			End Set
		End Property

		Public Property ParameterDefaultValues() As GartaNiaDictionary(Of String, String)
			Get
				' Keeps this getter from returning Nothing, even after FromXml stores the Nothing
				' that UnPackParameterDefaultValues returns for an empty string.
				If _ParameterDefaultValues Is Nothing Then
					_ParameterDefaultValues = New GartaNiaDictionary(Of String, String)
				End If
				Return _ParameterDefaultValues
			End Get
			Set(ByVal value As GartaNiaDictionary(Of String, String))
				_ParameterDefaultValues = value
			End Set
		End Property

#Region "Serialisation"

		''' <summary>
		''' Accepts either a document whose root is an "object" wrapper, in which case its first
		''' child is parsed, or a document whose root is the Report element itself. An empty or
		''' Nothing string returns Nothing, and malformed XML makes LoadXml throw an XmlException.
		''' </summary>
		Public Shared Shadows Function FromXmlString(provider As Provider, xmlString As String) As Report
			If String.IsNullOrEmpty(xmlString) Then
				Return Nothing
			End If
			Dim doc As XmlDocument = New XmlDocument()
			doc.LoadXml(xmlString)
			Dim element As XmlElement = TryCast(doc.SelectSingleNode("object"), XmlElement)
			If (element IsNot Nothing AndAlso element.HasChildNodes AndAlso element.ChildNodes.Count > 0) Then
				Return FromXml(provider, TryCast(element.ChildNodes(0), XmlElement))
			End If
			Return FromXml(provider, (TryCast(doc.SelectSingleNode("/*"), XmlElement)))
		End Function

		Public Shared Shadows Function FromXml(provider As Provider, currentElement As XmlElement) As Report

			' The element name must equal the class name "Report"; any other name throws
			' ArgumentException before any field is read.
			If currentElement.Name <> GetType(Report).Name Then
				Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Report).Name, currentElement.Name))
			End If

			Dim newReport As Report = New Report(provider)

			' Every attribute is optional: a missing one leaves the default from the field
			' initialisers, so a report without "tableId" keeps TableId.NoTable and one without
			' "reportId" keeps 0.
			If currentElement.Attributes("reportId") IsNot Nothing Then
				newReport.ReportId = SerializableObject.GetInteger(currentElement, "reportId")
			End If
			If currentElement.Attributes("serverReportId") IsNot Nothing Then
				newReport.ServerReportId = SerializableObject.GetInteger(currentElement, "serverReportId")
			End If
			If currentElement.Attributes("reportName") IsNot Nothing Then
				newReport.ReportName = SerializableObject.GetString(currentElement, "reportName")
			End If
			If currentElement.Attributes("description") IsNot Nothing Then
				newReport.Description = SerializableObject.GetString(currentElement, "description")
			End If
			If currentElement.Attributes("tableId") IsNot Nothing Then
				newReport.TableId = CType(SerializableObject.GetInteger(currentElement, "tableId"), TableId)
			End If
			' Generic is applied before "customerIds" is read, so the Generic setter clearing
			' CustomerIds cannot wipe the ids loaded below.
			If currentElement.Attributes("generic") IsNot Nothing Then
				newReport.Generic = SerializableObject.GetBoolean(currentElement, "generic")
			End If
			If currentElement.Attributes("active") IsNot Nothing Then
				newReport.Active = SerializableObject.GetBoolean(currentElement, "active")
			End If
			If currentElement.Attributes("objectDependent") IsNot Nothing Then
				newReport.ObjectDependent = SerializableObject.GetBoolean(currentElement, "objectDependent")
			End If
			If currentElement.Attributes("created") IsNot Nothing Then
				newReport.Created = SerializableObject.GetDate(currentElement, "created")
			End If
			If currentElement.Attributes("lastEdited") IsNot Nothing Then
				newReport.LastEdited = SerializableObject.GetDate(currentElement, "lastEdited")
			End If
			If currentElement.Attributes("report") IsNot Nothing Then
				newReport.cpc = SerializableObject.GetString(currentElement, "report")
			End If
			If currentElement.Attributes("reportByteArray") IsNot Nothing Then
				newReport.ReportByteArray = SerializableObject.GetByteArray(currentElement, "reportByteArray")
			End If
			If currentElement.Attributes("versionIds") IsNot Nothing Then
				newReport.VersionIds = SerializableObject.GetString(currentElement, "versionIds")
			End If
			If currentElement.Attributes("customerIds") IsNot Nothing Then
				newReport.CustomerIds = SerializableObject.GetString(currentElement, "customerIds")
			End If
			' CustomerNames and ShowMode are also set when their attributes are missing, restating
			' their field defaults explicitly.
			If currentElement.HasAttribute("customerNames") Then
				newReport.CustomerNames = SerializableObject.GetString(currentElement, "customerNames")
			Else
				newReport.CustomerNames = String.Empty
			End If
			' Assigned to the field rather than through the property, so the lazy provider load in
			' ReportTypeRelations is not triggered.
			newReport._ReportTypeRelations = GartaNiaObjectList(Of ReportTypeRelation).FromXml(provider.ReportTypeRelation, currentElement, "reportTypeRelations")
			If (currentElement.HasAttribute("parameterDefaultValues")) Then
				' The attribute holds the nested XML string produced by
				' PackParameterDefaultValues.
				newReport.ParameterDefaultValues = UnPackParameterDefaultValues(SerializableObject.GetString(currentElement, "parameterDefaultValues"))
			End If
			If (currentElement.HasAttribute("generateAtStartup")) Then
				newReport.GenerateAtStartup = SerializableObject.GetBoolean(currentElement, "generateAtStartup")
			End If
			If (currentElement.HasAttribute("showMode")) Then
				newReport.ShowMode = CType(SerializableObject.GetInteger(currentElement, "showMode"), ReportShowMode)
			Else
				newReport.ShowMode = ReportShowMode.ShowDependsOnParameterizing
			End If

			Return newReport

		End Function

		''' <summary>
		''' Adds this report's attributes to the element created by the base ToXml. Ids are written
		''' only when positive and strings only when non-empty, so FromXml restores defaults for the
		''' omitted ones. The table id, the flags, both dates and showMode are always written; State
		''' and the _Server timestamps are not written.
		''' </summary>
		Public Overrides Function ToXml(parentElement As XmlElement) As XmlElement

			Dim element As XmlElement = MyBase.ToXml(parentElement)

			If (ReportId > 0) Then SetAttribute(element, "reportId", ReportId)
			If (ServerReportId > 0) Then SetAttribute(element, "serverReportId", ServerReportId)
			If (Not String.IsNullOrEmpty(ReportName)) Then SetAttribute(element, "reportName", ReportName)
			If (Not String.IsNullOrEmpty(Description)) Then SetAttribute(element, "description", Description)
			SetAttribute(element, "tableId", CType(TableId, Integer))
			SetAttribute(element, "generic", Generic)
			SetAttribute(element, "active", Active)
			SetAttribute(element, "generateAtStartup", GenerateAtStartup)
			SetAttribute(element, "objectDependent", ObjectDependent)
			SetAttribute(element, "created", Created)
			SetAttribute(element, "lastEdited", LastEdited)
			If (Not String.IsNullOrEmpty(cpc)) Then SetAttribute(element, "report", cpc)
			If (ReportByteArray IsNot Nothing) Then SetAttribute(element, "reportByteArray", ReportByteArray)
			If (Not String.IsNullOrEmpty(VersionIds)) Then SetAttribute(element, "versionIds", VersionIds)
			If (Not String.IsNullOrEmpty(CustomerIds)) Then SetAttribute(element, "customerIds", CustomerIds)
			If (Not String.IsNullOrEmpty(CustomerNames)) Then SetAttribute(element, "customerNames", CustomerNames)
			' The whole dictionary becomes one attribute value containing its own small XML
			' document.
			If (ParameterDefaultValues IsNot Nothing AndAlso ParameterDefaultValues.Count > 0) Then
				SetAttribute(element, "parameterDefaultValues", PackParameterDefaultValues())
			End If
			' Uses the field, so a relation list that was never loaded is skipped instead of being
			' fetched from the provider just to be serialized.
			_ReportTypeRelations?.ToXml(element, "reportTypeRelations")
			SetAttribute(element, "showMode", CType(ShowMode, Integer))
			Return element

		End Function

		''' <summary>
		''' Produces a standalone document string; a single entry From=1 gives
		''' &lt;defaultParams&gt;&lt;param name="From" value="1" /&gt;&lt;/defaultParams&gt;, and an
		''' empty dictionary gives just the root element.
		''' </summary>
		Public Function PackParameterDefaultValues() As String
			Dim doc = New XmlDocument()
			Dim response As XmlElement = doc.CreateElement("defaultParams")
			Dim param As XmlElement
			For Each paramVal In ParameterDefaultValues
				param = doc.CreateElement("param")
				With param
					.Attributes.Append(doc.CreateAttribute("name")).Value = paramVal.Key
					.Attributes.Append(doc.CreateAttribute("value")).Value = paramVal.Value

				End With
				response.AppendChild(param)
			Next

			doc.AppendChild(response)
			Return doc.OuterXml
		End Function

		''' <summary>
		''' Reverses PackParameterDefaultValues by reading each "param" child of the root element;
		''' the root's name is not checked. Empty or Nothing input returns Nothing, and a param that
		''' lacks its name or value attribute raises a NullReferenceException at .Value.
		''' </summary>
		Public Shared Function UnPackParameterDefaultValues(responseString As String) As GartaNiaDictionary(Of String, String)
			If Not String.IsNullOrEmpty(responseString) Then
				Dim doc = New XmlDocument()
				doc.LoadXml(responseString)
				Dim paramNodes As XmlNodeList = doc.DocumentElement.SelectNodes("param")
				If (paramNodes IsNot Nothing) Then
					Dim params = New GartaNiaDictionary(Of String, String)()
					For Each paramNode As XmlNode In paramNodes
						params.Add(paramNode.Attributes("name").Value, paramNode.Attributes("value").Value)
					Next
					Return params
				End If
			End If
			Return Nothing
		End Function


#End Region

#Region "LoadAllReportHeaders (License Server)"
		''' <summary>
		''' Returns the merged list of server and local headers, each with a State. If the server
		''' call throws, its message is written to licenseServerError and the method continues with
		''' local data only, because reportDefinitionByServer stays Nothing.
		''' </summary>
		Public Shared Function LoadAllReportHeaders(provider As Provider, installationId As Integer, ByRef licenseServerError As String) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadAllReportHeaders))
			Dim reportDefinitionByServer As GartaNiaObjectList(Of Report)
			Try
				reportDefinitionByServer = LoadReportHeadersFromLicenseServer(provider, installationId)
			Catch ex As Exception
				licenseServerError = ex.Message
			End Try
			Dim reportDefinitionLocal = LoadAll(provider)
			Dim resultList = New GartaNiaObjectList(Of Report)()
			Dim serverReportIdsList = New List(Of Integer)

			' Without server data, the local reports are returned exactly as LoadAll gave them and
			' unsorted, marked Downloaded if they have a server id and Local otherwise.
			If (reportDefinitionByServer Is Nothing OrElse reportDefinitionByServer.Count = 0) Then
				For Each reportDefinitionLocalEntity In reportDefinitionLocal
					If reportDefinitionLocalEntity.ServerReportId > 0 Then
						reportDefinitionLocalEntity.State = ReportState.Downloaded
					Else
						reportDefinitionLocalEntity.State = ReportState.Local
					End If
				Next
				Return reportDefinitionLocal
			End If
			Dim reportCollection As Report
			Dim reportIsFound As Boolean = False
			' Each server header is matched against the local reports by comparing the server's
			' ReportId with the local ServerReportId, and the first match wins.
			For Each reportDefinitionByServerEntity In reportDefinitionByServer
				serverReportIdsList.Add(reportDefinitionByServerEntity.ReportId)
				'Looking for the server report among the local reports
				For Each reportDefinitionLocalEntity In reportDefinitionLocal
					' An older local copy becomes NewVersionAvailable and takes the server dates
					' into its _Server properties; any other match becomes Downloaded. A local
					' copy edited at 09:00 against a server copy edited at 11:00 is therefore
					' NewVersionAvailable.
					If reportDefinitionByServerEntity.ReportId = reportDefinitionLocalEntity.ServerReportId Then
						'Report is found on the server with the same ReportId
						'Create report in Resultcollection
						reportCollection = reportDefinitionLocalEntity.Clone
						'Compare EditDate
						If reportDefinitionLocalEntity.LastEdited < reportDefinitionByServerEntity.LastEdited Then
							'New version is available
							reportCollection.State = ReportState.NewVersionAvailable
							reportCollection.Created_Server = reportDefinitionByServerEntity.Created
							reportCollection.LastEdited_Server = reportDefinitionByServerEntity.LastEdited
						ElseIf (reportDefinitionLocalEntity.LastEdited >= reportDefinitionByServerEntity.LastEdited) Then
							'Report have been actualised
							reportCollection.State = ReportState.Downloaded
						End If
						reportIsFound = True
						Exit For
					End If
				Next
				If (reportIsFound) Then
					resultList.Add(reportCollection)
				Else
					'Report is not localized
					reportCollection = reportDefinitionByServerEntity.Clone
					' A server report with no local copy is returned as a clone of the server
					' header, marked ReadyToDownload.
					reportCollection.State = ReportState.ReadyToDownload
					resultList.Add(reportCollection)
				End If
				' Reset so that the next server entry is judged only on its own matches.
				reportIsFound = False
			Next

			'Check existing reports on client but not any more on server
			For Each localReport In reportDefinitionLocal
				' Local reports with no server id can never match above, so they are added here as
				' Local; these are the LoadAll instances themselves, not clones.
				If localReport.ServerReportId = 0 Then
					localReport.State = ReportState.Local
					resultList.Add(localReport)
				End If

				' A local report whose server id no longer appears on the server is still listed,
				' as Downloaded; matched reports are skipped because their clones were already
				' added.
				If localReport.ServerReportId > 0 AndAlso Not serverReportIdsList.Contains(localReport.ServerReportId) Then
					localReport.State = ReportState.Downloaded
					resultList.Add(localReport)
				End If
			Next
			' Sorting by ReportName happens only on this merged path.
			resultList.Sort("ReportName", ListSortDirection.Ascending)

			Return resultList

		End Function

		''' <summary>
		''' Sends the installation id and this assembly's file version to the license service; if
		''' the file version cannot be read or is empty, the assembly version is used instead. An
		''' empty response returns Nothing, which LoadAllReportHeaders handles like a missing server
		''' answer.
		''' </summary>
		Private Shared Function LoadReportHeadersFromLicenseServer(provider As Provider, installationId As Integer) As GartaNiaObjectList(Of Report)
			Dim defaultVersion As String
			Try
				defaultVersion = FileVersionInfo.GetVersionInfo(Assembly.GetExecutingAssembly().Location).FileVersion
			Catch ex As Exception
				defaultVersion = String.Empty
			End Try
			If (String.IsNullOrEmpty(defaultVersion)) Then
				defaultVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString()
			End If

			' The service address comes from the admin value of the
			' Settings_AdminWebServiceAddress setting.
			Dim adminWebServiceAddress = CType(Settings.AllSettings(SettingEnum.Settings_AdminWebServiceAddress).Value, StringValue)(TypeSetting.AdminSetting)

			Dim responseString As String
			' Using disposes the client once the single call returns or throws; an exception here
			' propagates up to LoadAllReportHeaders.
			Using client = New WebServiceClient.LicenseServiceClient(adminWebServiceAddress)
				responseString = client.LoadReportHeadersByInstallationId(installationId, defaultVersion)
			End Using
			If String.IsNullOrEmpty(responseString) Then Return Nothing
			Return GartaNiaObjectList(Of Report).FromXmlString(provider.Report, responseString)
		End Function

		Public Shared ReadOnly Property AllReportHeadersCashe(provider As Provider,
		                                                      installationId As Integer,
		                                                      licenseServerError As String) As GartaNiaObjectList(Of Report)
			Get
				' Loaded on the first read only; a Nothing result is replaced by an empty list, so
				' a failed load is not retried on later reads.
				If _AllReportHeadersCashe Is Nothing Then
					_AllReportHeadersCashe = LoadAllReportHeaders(provider, installationId, licenseServerError)
					If _AllReportHeadersCashe Is Nothing Then _AllReportHeadersCashe = New GartaNiaObjectList(Of Report)()
				End If
				Return _AllReportHeadersCashe
			End Get
		End Property


#End Region

#Region "LoadAll (Client)"
		''' <summary>
		''' This loader and the ones below only validate provider and pass their arguments unchanged
		''' to provider.Report.
		''' </summary>
		Public Shared Function LoadAll(provider As Provider) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadAll))
			Return provider.Report.LoadAll
		End Function

		Public Shared Function LoadById(provider As Provider, reportId As Integer) As Report
			CheckProvider(provider, NameOf(LoadById))
			Return provider.Report.LoadById(reportId)
		End Function

		Public Shared Function LoadByType(provider As Provider, typeId As Integer, tableId As TableId, checkPermissions As Boolean) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadByType))
			Return provider.Report.LoadByType(typeId, tableId, checkPermissions)
		End Function

#End Region

#Region "Save (Client)"
		''' <summary>
		''' Clears the header dictionary after the provider save, so ReportInCacheByReportId
		''' rebuilds it and sees the saved values; returns the id supplied by the provider.
		''' </summary>
		Public Function Save() As Integer
			Dim ID As Integer = Provider.Report.Save(Me)
			ClearAllLicenseServerReportHeadersInCacheDict()
			Return ID
		End Function

		''' <summary>
		''' Unlike the instance Save, this overload leaves the header dictionary as it is, so cached
		''' headers keep the values they had before the save.
		''' </summary>
		Public Shared Function Save(provider As Provider, report As Report) As Integer
			CheckProvider(provider, NameOf(Save))
			Return provider.Report.Save(report)
		End Function

		Public Shared Function CheckName(provider As Provider, reportId As Integer, name As String) As Boolean
			CheckProvider(provider, NameOf(CheckName))
			Return provider.Report.CheckName(reportId, name)
		End Function


#End Region

#Region "Delete (Client)"

		''' <summary>
		''' Leaves the header dictionary as it is, so ReportInCacheByReportId can still return the
		''' deleted report until the dictionary is cleared.
		''' </summary>
		Public Shared Sub Delete(provider As Provider, reportId As Integer)
			CheckProvider(provider, NameOf(Delete))
			provider.Report.Delete(reportId)
		End Sub

#End Region

#Region "LoadReportHeaders (Server)"

		''' <summary>
		''' The two overloads identify the caller either by customerName with
		''' encryptedDatabaseNameHash or by installationId; both pass the version string through.
		''' </summary>
		Public Shared Function LoadReportHeaders(provider As Provider, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadReportHeaders))
			Return provider.Report.LoadReportHeaders(customerName, encryptedDatabaseNameHash, version)
		End Function

		Public Shared Function LoadReportHeaders(provider As Provider, installationId As Integer, version As String) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadReportHeaders))
			Return provider.Report.LoadReportHeaders(installationId, version)
		End Function

#End Region

		Public Shared Function LoadReportDefinition(provider As Provider, repordId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As String
			CheckProvider(provider, NameOf(LoadReportDefinition))
			Return provider.Report.LoadReportDefinition(repordId, customerName, encryptedDatabaseNameHash, version)
		End Function

		Public Shared Function LoadReportDefinition(provider As Provider, repordId As Integer, installationId As Integer, version As String) As String
			CheckProvider(provider, NameOf(LoadReportDefinition))
			Return provider.Report.LoadReportDefinition(repordId, installationId, version)
		End Function


		Public Shared Function CheckIfSpecialModuleEnabledByInstallationId(provider As Provider, installationId As Integer, moduleId As Integer) As Boolean
			CheckProvider(provider, NameOf(CheckIfSpecialModuleEnabledByInstallationId))
			Return provider.Report.CheckIfSpecialModuleEnabledByInstallationId(installationId, moduleId)
		End Function

		Public Shared Function LoadDefinitionsByTableId(provider As Provider, tableId As TableId) As GartaNiaObjectList(Of Report)
			CheckProvider(provider, NameOf(LoadDefinitionsByTableId))
			Return provider.Report.LoadDefinitionsByTableId(tableId)
		End Function

		Public Shared Function LoadReportDefinitionByCustomer(provider As Provider, reportId As Integer, customerName As String, encryptedDatabaseNameHash As Byte(), version As String) As Report
			CheckProvider(provider, NameOf(LoadReportDefinitionByCustomer))
			Return provider.Report.LoadReportDefinitionByCustomer(reportId, customerName, encryptedDatabaseNameHash, version)
		End Function

		Public Shared Function LoadReportDefinitionByInstallationId(provider As Provider, reportId As Integer, installationId As Integer, version As String) As Report
			CheckProvider(provider, NameOf(LoadReportDefinitionByInstallationId))
			Return provider.Report.LoadReportDefinitionByInstallationId(reportId, installationId, version)
		End Function

		''' <summary>
		''' Every shared entry point except GenerateAndSave calls this check; the text built from
		''' the method name is passed as the exception's paramName argument.
		''' </summary>
		Private Shared Sub CheckProvider(provider As Provider, nameOfMethod As String)
			If provider Is Nothing Then Throw New ArgumentNullException("provider is empty in " & nameOfMethod)
		End Sub

#Region "Cache"


		Public Shared ReadOnly Property AllLicenseServerReportHeadersInCacheDict(provider As Provider) As Dictionary(Of Integer, Report)
			Get
				' Built from the local reports through LoadAll on first access; provider is
				' checked and used only then, so later calls ignore the argument.
				If _AllLicenseServerReportHeadersInCacheDict Is Nothing Then
					CheckProvider(provider, "ReportHeadersInCache")
					_AllLicenseServerReportHeadersInCacheDict = New Dictionary(Of Integer, Report)()
					Dim headerCollection = LoadAll(provider)
					If headerCollection IsNot Nothing AndAlso headerCollection.Count > 0 Then
						For Each header In headerCollection
							' Nothing entries are skipped, and when two headers share a ReportId
							' only the first one is kept.
							If (header IsNot Nothing AndAlso
								Not _AllLicenseServerReportHeadersInCacheDict.ContainsKey(header.ReportId)) Then
								Dim headerWithoutReport As Report = header.Clone
								' The definition text is removed from the cached clone so that the
								' dictionary holds headers only; ReportByteArray is not cleared
								' here.
								headerWithoutReport.cpc = Nothing
								_AllLicenseServerReportHeadersInCacheDict.Add(headerWithoutReport.ReportId, headerWithoutReport)
							End If
						Next
					End If
				End If
				Return _AllLicenseServerReportHeadersInCacheDict
			End Get
		End Property

		Public Shared ReadOnly Property ReportInCacheByReportId(provider As Provider, reportId As Integer) As Report
			Get
				' A non-positive id returns Nothing, but the dictionary is still built first
				' because it is evaluated before the id check.
				If AllLicenseServerReportHeadersInCacheDict(provider) IsNot Nothing AndAlso reportId > 0 AndAlso AllLicenseServerReportHeadersInCacheDict(provider).ContainsKey(reportId) Then
					Return AllLicenseServerReportHeadersInCacheDict(provider)(reportId)
				End If
				Return Nothing
			End Get
		End Property

		Private Shared Sub ClearAllLicenseServerReportHeadersInCacheDict()
			_AllLicenseServerReportHeadersInCacheDict = Nothing
		End Sub

#End Region

#Region "Equality"

		''' <summary>
		''' Shadows the base Clone so that it returns a Report; DirectCast throws
		''' InvalidCastException if the base Clone returns anything else.
		''' </summary>
		Public Shadows Function Clone() As Report
			Return DirectCast(MyBase.Clone(), Report)
		End Function
		''' <summary>
		''' Compares ids, name, description, table, flags, dates and cpc field by field, and
		''' compares VersionIds and CustomerIds after both sides pass through
		''' Converter.SortJoinedIDsString. ShowMode, GenerateAtStartup, ReportByteArray,
		''' CustomerNames, State, parameter defaults and relations take no part in the comparison.
		''' </summary>
		Public Overrides Function Equals(obj As Object) As Boolean
			If (obj Is Nothing OrElse Not (TypeOf obj Is Report)) Then
				Return False
			End If
			Dim t As Report = TryCast(obj, Report)
			If (t Is Nothing) Then
				Return False
			End If
			If (ReportId <> t.ReportId) Then
				Return False
			End If
			If (ServerReportId <> t.ServerReportId) Then
				Return False
			End If
			If (ReportName <> t.ReportName) Then
				Return False
			End If
			If (Description <> t.Description) Then
				Return False
			End If
			If (TableId <> t.TableId) Then
				Return False
			End If
			If (Generic <> t.Generic) Then
				Return False
			End If
			If (Active <> t.Active) Then
				Return False
			End If
			If (ObjectDependent <> t.ObjectDependent) Then
				Return False
			End If
			If (Created <> t.Created) Then
				Return False
			End If
			If (LastEdited <> t.LastEdited) Then
				Return False
			End If
			If (cpc <> t.cpc) Then
				Return False
			End If
			If (Converter.SortJoinedIDsString(VersionIds, ",") <> Converter.SortJoinedIDsString(t.VersionIds, ",")) Then
				Return False
			End If
			If (Converter.SortJoinedIDsString(CustomerIds, ",") <> Converter.SortJoinedIDsString(t.CustomerIds, ",")) Then
				Return False
			End If
			Return True

		End Function

		''' <summary>
		''' Copies the header fields and cpc onto this instance and ignores a Nothing argument;
		''' ServerReportId, ReportByteArray, ShowMode, GenerateAtStartup, State and parameter
		''' defaults keep their current values.
		''' </summary>
		Public Sub CopyProperties(otherReport As Report)
			If otherReport Is Nothing Then
				Return
			End If

			ReportId = otherReport.ReportId
			ReportName = otherReport.ReportName
			Description = otherReport.Description
			TableId = otherReport.TableId
			' Generic is copied before CustomerIds, so the ids taken from otherReport are not
			' erased by the Generic setter.
			Generic = otherReport.Generic
			Active = otherReport.Active
			ObjectDependent = otherReport.ObjectDependent
			Created = otherReport.Created
			LastEdited = otherReport.LastEdited
			cpc = otherReport.cpc
			VersionIds = otherReport.VersionIds
			CustomerIds = otherReport.CustomerIds
			CustomerNames = otherReport.CustomerNames

		End Sub

#End Region

		''' <summary>
		''' Throws ArgumentException directly instead of calling CheckProvider; the returned string
		''' comes from the provider unchanged.
		''' </summary>
		Public Shared Function GenerateAndSave(provider As Provider, reportId As Integer, parameters As GartaNiaObjectList(Of ReportParameter)) As String
			If provider Is Nothing Then Throw New ArgumentException("provider")
			Return provider.Report.GenerateAndSave(reportId, parameters)
		End Function

		''' <summary>
		''' A Nothing report gives False, while a report whose ReportByteArray is Nothing gives True
		''' through the overload below.
		''' </summary>
		Public Shared Function ReportWasNotSavedAsByteAray(report As Report) As Boolean
			If report IsNot Nothing Then
				Return ReportWasNotSavedAsByteAray(report.ReportByteArray)
			End If
			Return False
		End Function

		''' <summary>
		''' Returns True when every byte at an odd index is zero, stopping at the first non-zero
		''' one; bytes at even indexes are ignored. Nothing or an empty array gives True, so {65, 0,
		''' 66, 0} gives True and {65, 0, 66, 7} gives False.
		''' </summary>
		Public Shared Function ReportWasNotSavedAsByteAray(reportContent() As Byte) As Boolean
			Dim result As Boolean = True
			If reportContent IsNot Nothing Then
				Dim zero As Byte = System.Convert.ToByte(0)
				For i = 0 To reportContent.Length - 1
					If result = False Then
						Exit For
					End If
					If i Mod 2 = 0 Then Continue For
					result = reportContent(i) = zero
				Next
			End If
			Return result
		End Function

	End Class


End Namespace
