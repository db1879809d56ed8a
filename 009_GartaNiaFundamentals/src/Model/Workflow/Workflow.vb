' Holds the stored definition of a workflow (name, target table, start forms, who may start it,
' external-site relation and created/edited/published stamps) and moves it between XML, the data
' layer and callers. Shared methods check that a provider was supplied and then hand the call to
' provider.Workflow, while instance methods do the same through the provider kept by the base
' class. FromXml and ToXml use the same attribute names, so a written element can be read back
' into an equal set of fields. Version lists and user details are not loaded with the workflow:
' they are fetched through the provider on first access and then cached on the instance.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Users

Namespace Model.Workflow
  Public Class Workflow
    Inherits GartaNiaObject

#Region " Constructors "

    ''' <summary>
    ''' Passes the provider to the base class, which keeps it as MyBase.Provider; instance Save,
    ''' Delete, Disable, Start, CheckName, Reload and the lazy loaders below all depend on it.
    ''' </summary>
    Private Sub New(ByVal provider As Provider)
      MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Calls the base parameterless constructor implicitly, so no provider is handed over here.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Checks the provider before building the object, because every later provider-based member of
    ''' the instance reads it.
    ''' </summary>
    Public Shared Function Create(ByVal provider As Provider) As Workflow
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Return New Workflow(provider)
    End Function

#End Region

#Region " XML Methods "

    ''' <summary>
    ''' The base class creates the element under parentElement, and each field is then written as an
    ''' attribute on it. Every attribute is written on each call, so FromXml can find all of them in
    ''' output from this method.
    ''' </summary>
    Public Overrides Function ToXml(ByVal parentElement As System.Xml.XmlElement) As System.Xml.XmlElement
      Dim xmlElement As System.Xml.XmlElement = MyBase.ToXml(parentElement)

      SetAttribute(xmlElement, "workflowId", WorkflowId)
      SetAttribute(xmlElement, "name", Name)
      SetAttribute(xmlElement, "guid", GUID)
      ' Enum values are written as their integer form, and FromXml casts them back with CType, so
      ' the numeric values of TableId and WorkflowExternalSiteRelationType must stay stable for
      ' stored XML to read back correctly.
      SetAttribute(xmlElement, "tableId", CInt(TableId))
      SetAttribute(xmlElement, "formBaseId", FormBaseId)
      SetAttribute(xmlElement, "startUpFormId", StartUpFormId)
      SetAttribute(xmlElement, "description", Description)
      SetAttribute(xmlElement, "allowToStartManually", AllowToStartManually)
      SetAttribute(xmlElement, "allowToUseInEventManager", AllowToUseInEventManager)
      SetAttribute(xmlElement, "userNames", UserNames)
      SetAttribute(xmlElement, "userGroups", GroupNames)
      SetAttribute(xmlElement, "externalSiteRelationType", CInt(ExternalSiteRelationType))
      SetAttribute(xmlElement, "isDeleted", IsDeleted)
      SetAttribute(xmlElement, "isNewWorkflow", IsNewWorkflow)

      SetAttribute(xmlElement, "created", Created)
      SetAttribute(xmlElement, "createdBy", CreatedBy)
      SetAttribute(xmlElement, "createdByName", CreatedBy_Name)
      SetAttribute(xmlElement, "createdByDisplayName", CreatedBy_DisplayName)
      SetAttribute(xmlElement, "lastEdited", LastEdited)
      SetAttribute(xmlElement, "lastEditedBy", LastEditedBy)
      SetAttribute(xmlElement, "lastEditedByName", LastEditedBy_Name)
      ' This attribute name starts with a capital L, unlike the others. FromXml uses the same
      ' spelling, and XML attribute names are case-sensitive, so both places must change together.
      SetAttribute(xmlElement, "LastEditedByDisplayName", LastEditedBy_DisplayName)
      SetAttribute(xmlElement, "published", Published)
      SetAttribute(xmlElement, "publishedBy", PublishedBy)
      SetAttribute(xmlElement, "publishedByName", PublishedBy_Name)
      SetAttribute(xmlElement, "publishedByDisplayName", PublishedBy_DisplayName)
      SetAttribute(xmlElement, "publishedVersion", PublishedVersion)

      Return xmlElement
    End Function

    ''' <summary>
    ''' The element name must equal the class name "Workflow" or an ArgumentException is thrown.
    ''' That is the element name this method expects from ToXml.
    ''' </summary>
    Public Shared Function FromXml(ByVal provider As Provider, ByVal currentElement As System.Xml.XmlElement) As Workflow
      If currentElement.Name <> GetType(Workflow).Name Then Throw New ArgumentException(String.Format("The tag name of the current element in the XML is not correct. Expected: {0}. Was {1}.", GetType(Workflow).Name, currentElement.Name))

      ' Uses the private constructor so the new object carries the caller's provider for later
      ' instance calls.
      Dim workflow As Workflow = New Workflow(provider)

      With workflow
        ' These identity and flag attributes are read without a presence check. The remaining
        ' attributes are read only when they are present, and an absent one leaves the field at
        ' its default, such as an empty Description, 0 or Date.MinValue.
        .WorkflowId = GetInteger(currentElement, "workflowId")
        .Name = GetString(currentElement, "name")
        .GUID = GetString(currentElement, "guid")
        .TableId = CType(GetInteger(currentElement, "tableId"), TableId)
        .FormBaseId = GetInteger(currentElement, "formBaseId")
        .StartUpFormId = GetInteger(currentElement, "startUpFormId")
        If currentElement.Attributes("description") IsNot Nothing Then
          .Description = GetString(currentElement, "description")
        End If

        .AllowToStartManually = GetBoolean(currentElement, "allowToStartManually")
        .AllowToUseInEventManager = GetBoolean(currentElement, "allowToUseInEventManager")

        ' The "userGroups" attribute is read only when "userNames" exists. An element that has
        ' userGroups but no userNames leaves GroupNames at Nothing.
        If currentElement.Attributes("userNames") IsNot Nothing Then
          .UserNames = GetString(currentElement, "userNames")
          .GroupNames = GetString(currentElement, "userGroups")
        End If

        If currentElement.Attributes("externalSiteRelationType") IsNot Nothing Then
          .ExternalSiteRelationType = CType(GetInteger(currentElement, "externalSiteRelationType"), WorkflowExternalSiteRelationType)
        End If

        If currentElement.Attributes("isDeleted") IsNot Nothing Then
          .IsDeleted = GetBoolean(currentElement, "isDeleted")
        End If

        If currentElement.Attributes("isNewWorkflow") IsNot Nothing Then
          .IsNewWorkflow = GetBoolean(currentElement, "isNewWorkflow")
        End If

        ' Each audit attribute is checked on its own, so a partial set, for example created
        ' without publishedBy, is accepted and only the fields that are present get filled.
        If currentElement.Attributes("created") IsNot Nothing Then
          .Created = GetDate(currentElement, "created")
        End If
        If currentElement.Attributes("createdBy") IsNot Nothing Then
          .CreatedBy = GetInteger(currentElement, "createdBy")
        End If
        If currentElement.Attributes("createdByName") IsNot Nothing Then
          .CreatedBy_Name = GetString(currentElement, "createdByName")
        End If
        If currentElement.Attributes("createdByDisplayName") IsNot Nothing Then
          .CreatedBy_DisplayName = GetString(currentElement, "createdByDisplayName")
        End If
        If currentElement.Attributes("lastEdited") IsNot Nothing Then
          .LastEdited = GetDate(currentElement, "lastEdited")
        End If
        If currentElement.Attributes("lastEditedBy") IsNot Nothing Then
          .LastEditedBy = GetInteger(currentElement, "lastEditedBy")
        End If
        If currentElement.Attributes("lastEditedByName") IsNot Nothing Then
          .LastEditedBy_Name = GetString(currentElement, "lastEditedByName")
        End If
        If currentElement.Attributes("LastEditedByDisplayName") IsNot Nothing Then
          .LastEditedBy_DisplayName = GetString(currentElement, "LastEditedByDisplayName")
        End If
        If currentElement.Attributes("published") IsNot Nothing Then
          .Published = GetDate(currentElement, "published")
        End If
        If currentElement.Attributes("publishedBy") IsNot Nothing Then
          .PublishedBy = GetInteger(currentElement, "publishedBy")
        End If
        If currentElement.Attributes("publishedByName") IsNot Nothing Then
          .PublishedBy_Name = GetString(currentElement, "publishedByName")
        End If
        If currentElement.Attributes("publishedByDisplayName") IsNot Nothing Then
          .PublishedBy_DisplayName = GetString(currentElement, "publishedByDisplayName")
        End If
        If currentElement.Attributes("publishedVersion") IsNot Nothing Then
          .PublishedVersion = GetInteger(currentElement, "publishedVersion")
        End If
      End With
      Return workflow
    End Function

#End Region

    ''' <summary>
    ''' Loads a fresh copy by WorkflowId with extended data and copies the listed fields onto this
    ''' instance. WorkflowId, GUID, TableId, IsDeleted, IsNewWorkflow, RowVersion and the cached
    ''' version and user objects keep their current values.
    ''' </summary>
    Public Overrides Sub Reload()
      Dim newWorkflow As Workflow = Workflow.LoadById(MyBase.Provider, WorkflowId, True)
      Name = newWorkflow.Name
      AllowToStartManually = newWorkflow.AllowToStartManually
      AllowToUseInEventManager = newWorkflow.AllowToUseInEventManager
      Description = newWorkflow.Description
      ExternalSiteRelationType = newWorkflow.ExternalSiteRelationType
      FormBaseId = newWorkflow.FormBaseId
      LastEdited = newWorkflow.LastEdited
      LastEditedBy = newWorkflow.LastEditedBy
      LastEditedBy_DisplayName = newWorkflow.LastEditedBy_DisplayName
      LastEditedBy_Name = newWorkflow.LastEditedBy_Name
      Created = newWorkflow.Created
      CreatedBy = newWorkflow.CreatedBy
      CreatedBy_DisplayName = newWorkflow.CreatedBy_DisplayName
      CreatedBy_Name = newWorkflow.CreatedBy_Name
      Published = newWorkflow.Published
      PublishedBy = newWorkflow.PublishedBy
      PublishedBy_DisplayName = newWorkflow.PublishedBy_DisplayName
      PublishedBy_Name = newWorkflow.PublishedBy_Name
      PublishedVersion = newWorkflow.PublishedVersion
      StartUpFormId = newWorkflow.StartUpFormId
      GroupNames = newWorkflow.GroupNames
      UserNames = newWorkflow.UserNames
    End Sub

#Region " Static Save "

    ''' <summary>
    ''' Returns the id from the data layer but does not write it back to the passed workflow; the
    ''' instance Save below does.
    ''' </summary>
    Public Shared Function Save(ByVal provider As Provider, ByVal workflow As Workflow) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.Save(workflow)
    End Function

#End Region

    ' Instance Save
    Public Function Save() As Integer
      ' Storing the returned id means a new object (WorkflowId 0) no longer reports IsNewObject
      ' after it has been saved, so a later Save acts on the same record.
      Me.WorkflowId = MyBase.Provider.Workflow.Save(Me)
      Return Me.WorkflowId
    End Function

    ''' <summary>
    ''' Checks its arguments before calling the data layer: the source id must be 1 or more, and the
    ''' name must be neither null nor empty. A name of only spaces passes this check.
    ''' </summary>
    Public Shared Function Copy(ByVal provider As Provider, ByVal sourceWorkflowId As Integer, ByVal newName As String) As Workflow
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      If sourceWorkflowId <= 0 Then
        Throw New ArgumentOutOfRangeException("sourceWorkflowId", "Parameter must be greater than zero")
      End If

      If String.IsNullOrEmpty(newName) Then
        Throw New ArgumentOutOfRangeException("newName", "Parameter must be non-empty")
      End If
      Return provider.Workflow.Copy(sourceWorkflowId, newName)
    End Function

    ''' <summary>
    ''' The current user's id is taken from the provider, not from a parameter, and passed along
    ''' with the two copy flags.
    ''' </summary>
    Public Shared Sub CopyPermissionAndTypes(ByVal provider As Provider, ByVal workflowId As Integer, ByVal targetWorkflowId As Integer, ByVal copyPermissions As Boolean, ByVal copyTypes As Boolean)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      provider.Workflow.CopyPermissionAndTypes(workflowId, targetWorkflowId, copyPermissions, copyTypes, provider.UserId)
    End Sub

#Region " Static Load "

    Public Shared Function LoadAll(ByVal provider As Provider, ByVal loadExtendedData As Boolean) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Workflow.LoadAll(loadExtendedData)
    End Function

    ''' <summary>
    ''' loadExtendedData defaults to False here. Reload passes True.
    ''' </summary>
    Public Shared Function LoadById(ByVal provider As Provider, ByVal workflowId As Integer, Optional ByVal loadExtendedData As Boolean = False) As Workflow
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Workflow.LoadById(workflowId, loadExtendedData)
    End Function

#End Region

    Public Shared Sub Delete(provider As Provider, workflowId As Integer)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.Workflow.Delete(workflowId)
    End Sub

    ''' <summary>
    ''' Uses this instance's provider and WorkflowId; the shared overload performs the null check on
    ''' the provider.
    ''' </summary>
    Public Sub Delete()
      Workflow.Delete(MyBase.Provider, Me.WorkflowId)
    End Sub

    Public Shared Function Disable(provider As Provider, workflowId As Integer) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Workflow.Disable(workflowId)
    End Function

    ''' <summary>
    ''' Returns whatever Boolean the data layer reports for the disable call on this WorkflowId.
    ''' </summary>
    Public Function Disable() As Boolean
      Return Workflow.Disable(MyBase.Provider, Me.WorkflowId)
    End Function

    Public Shared Function LoadByTableId(ByVal provider As Provider, ByVal tableId As Enums.TableId, ByVal loadExtendedData As Boolean) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      Return provider.Workflow.LoadByTableId(tableId, loadExtendedData)
    End Function

    Public Shared Function LoadCheckedByRecordIdTableId(ByVal provider As Provider, ByVal recordId As Integer, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadCheckedByRecordIdTableId(recordId, tableId)
    End Function

    Public Shared Function LoadByTableIdListIDs(ByVal provider As Provider, ByVal idList As String, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadByTableIdListIDs(idList, tableId)
    End Function

    Public Shared Function LoadRelatedObjectTypeIds(ByVal provider As Provider, ByVal workflowId As Integer, ByVal tableId As Enums.TableId) As Integer()
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadRelatedObjectTypeIds(workflowId, tableId)
    End Function

    Public Shared Sub SaveRelatedObjectTypeIds(ByVal provider As Provider, ByVal workflowId As Integer, ByVal tableId As Enums.TableId, ByVal ids As Integer())
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If

      provider.Workflow.SaveRelatedObjectTypeIds(workflowId, tableId, ids)
    End Sub

    ''' <summary>
    ''' Unlike the shared Start, this overload discards the Integer that the data layer returns.
    ''' Note that userId is passed last to the data layer even though it comes before customData
    ''' here.
    ''' </summary>
    Public Sub Start(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal userId As Integer, Optional ByVal customData As String = "", Optional ByVal partList As GartaNiaObjectList(Of Part.Part) = Nothing)
      MyBase.Provider.Workflow.Start(Me.WorkflowId, recordId, tableId, customData, partList, userId)
    End Sub

    Public Shared Function Start(ByVal provider As Provider, ByVal workflowId As Integer, ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal userId As Integer, Optional ByVal customData As String = "", Optional ByVal partList As GartaNiaObjectList(Of Part.Part) = Nothing) As Integer
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.Start(workflowId, recordId, tableId, customData, partList, userId)
    End Function

    Public Shared Function CheckName(ByVal provider As Provider, ByVal workflowId As Integer, ByVal name As String) As Boolean
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.CheckName(workflowId, name)
    End Function

    ''' <summary>
    ''' Checks the current Name against the current WorkflowId; the result comes straight from
    ''' provider.Workflow.CheckName.
    ''' </summary>
    Public Function CheckName() As Boolean
      Return MyBase.Provider.Workflow.CheckName(Me.WorkflowId, Me.Name)
    End Function

    Public Shared Function LoadByLoadType(ByVal provider As Provider, ByVal loadType As Workflow.LoadType, ByVal tableId As Enums.TableId) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadByLoadType(loadType, tableId)
    End Function

    ''' <summary>
    ''' Same as the five-argument overload with ignorePermissions set to False.
    ''' </summary>
    Public Shared Function LoadByExternalPublishSiteId(ByVal provider As Provider, ByVal externalPublishSiteId As Integer, ByVal workflowExternalSiteRelationType As WorkflowExternalSiteRelationType, ByVal relationExists As Boolean) As GartaNiaObjectList(Of Workflow)
      Return LoadByExternalPublishSiteId(provider, externalPublishSiteId, workflowExternalSiteRelationType, relationExists, False)
    End Function

    Public Shared Function LoadByExternalPublishSiteId(ByVal provider As Provider, ByVal externalPublishSiteId As Integer, ByVal workflowExternalSiteRelationType As WorkflowExternalSiteRelationType, ByVal relationExists As Boolean, ByVal ignorePermissions As Boolean) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadByExternalPublishSiteId(externalPublishSiteId, workflowExternalSiteRelationType, relationExists, ignorePermissions)
    End Function

#Region " Properties "

    ''' <summary>
    ''' 0 marks an unsaved workflow (see IsNewObject). The id is set by the instance Save or read
    ''' from XML.
    ''' </summary>
    Public Property WorkflowId As Integer

    ''' <summary>
    ''' Not written by ToXml, not read by FromXml and not copied by Reload.
    ''' </summary>
    Public Property RowVersion As Date

    ''' <summary>
    ''' The setter stores the value as given; this limit is not applied in this class.
    ''' </summary>
    Public Const NameMaxLength As Integer = 200
    Private _Name As String
    Public Property Name() As String
      Get
        Return Me._Name
      End Get
      Set(ByVal value As String)
        Me._Name = value
      End Set
    End Property

    ''' <summary>
    ''' Adds a localized label for the target table to the name. Tables without a case of their own
    ''' fall back to the enum's text.
    ''' </summary>
    Public ReadOnly Property DisplayName As String
      Get
        Dim workflowObjectType As String = Nothing
        Select Case TableId
          Case TableId.Document
            workflowObjectType = Label.GetLabel("@General_Document")
          Case TableId.[File]
            workflowObjectType = Label.GetLabel("@General_File")
          Case TableId.Company
            workflowObjectType = Label.GetLabel("@AddressBook_Company")
          Case TableId.Person
            workflowObjectType = Label.GetLabel("@General_Person")
          Case TableId.Form
            workflowObjectType = Label.GetLabel("@General_Form")
          Case TableId.Task
            workflowObjectType = Label.GetLabel("@Task_Task")
          ' Enum.ToString gives the member name, or the number if the value has no defined member.
          Case Else
            workflowObjectType = TableId.ToString()
        End Select

        ' For example, Name "Approve" with TableId.Task gives "Approve (" followed by the
        ' @Task_Task label and ")". A Nothing Name gives just the part in brackets.
        Return $"{Name} ({workflowObjectType})"
      End Get
    End Property

    Public Const GUIDMaxLength As Integer = 50
    Private _GUID As String
    Public Property GUID() As String
      Get
        Return Me._GUID
      End Get
      Set(ByVal value As String)
        Me._GUID = value
      End Set
    End Property

    Private _TableId As TableId
    Public Property TableId() As TableId
      Get
        Return Me._TableId
      End Get
      Set(ByVal value As TableId)
        Me._TableId = value
      End Set
    End Property

    Public Property FormBaseId As Integer

    Public Property StartUpFormId As Integer

    Private _LatestVersion As WorkflowVersion

    ''' <summary>
    ''' Loaded on first read and cached. If the load returns Nothing, nothing is cached and the next
    ''' read tries again. The setter can fill or clear the cache directly.
    ''' </summary>
    Public Property LatestVersion As WorkflowVersion
      Get
        If _LatestVersion Is Nothing Then
          _LatestVersion = WorkflowVersion.LoadLatestVersion(Provider, WorkflowId)

          If _LatestVersion IsNot Nothing Then
            ' Gives the loaded version a back-reference to this instance, so the version refers to
            ' this object and not to a separate copy.
            _LatestVersion.Workflow = Me
          End If
        End If
        Return _LatestVersion
      End Get
      Set(value As WorkflowVersion)
        _LatestVersion = value
      End Set
    End Property

    Private _WorkflowVersions As GartaNiaObjectList(Of WorkflowVersion)
    ''' <summary>
    ''' The getter never returns Nothing. It loads once by WorkflowId, sets each version's Workflow
    ''' to this instance, and falls back to an empty list if the load returns Nothing.
    ''' </summary>
    Public Property WorkflowVersions As GartaNiaObjectList(Of WorkflowVersion)
      Get
        If _WorkflowVersions Is Nothing Then
          _WorkflowVersions = WorkflowVersion.LoadByWorkflowId(Provider, WorkflowId)

          If _WorkflowVersions IsNot Nothing Then
            For Each workflowVersion As WorkflowVersion In _WorkflowVersions
              workflowVersion.Workflow = Me
            Next
          End If
        End If

        ' An empty list is created only when the load above returned Nothing, so the loop that
        ' follows has no items to visit.
        If (_WorkflowVersions Is Nothing) Then
          _WorkflowVersions = New GartaNiaObjectList(Of WorkflowVersion)
          If _WorkflowVersions IsNot Nothing Then
            For Each workflowVersion As WorkflowVersion In _WorkflowVersions
              workflowVersion.Workflow = Me
            Next
          End If
        End If

        Return _WorkflowVersions
      End Get
      Set(ByVal value As GartaNiaObjectList(Of WorkflowVersion))
        _WorkflowVersions = value
      End Set
    End Property

    Public Const DescriptionMaxLength As Integer = 500
    ''' <summary>
    ''' Starts as String.Empty, so Description is not Nothing unless it is set to Nothing later.
    ''' FromXml keeps the empty value when the description attribute is missing.
    ''' </summary>
    Private _Description As String = String.Empty
    Public Property Description() As String
      Get
        Return Me._Description
      End Get
      Set(ByVal value As String)
        Me._Description = value
      End Set
    End Property

#Region " New Properties "

    Public Property AllowToStartManually As Boolean
    Public Property AllowToUseInEventManager As Boolean

    ''' <summary>
    ''' Based only on WorkflowId being 0, not on IsNewWorkflow.
    ''' </summary>
    Public Overrides ReadOnly Property IsNewObject As Boolean
      Get
        Return Me.WorkflowId = 0
      End Get
    End Property

#End Region

#Region "User Permissions List for workflow to start or as an event"

    Private _UserNames As String
    Public Property UserNames As String
      Get
        Return _UserNames
      End Get
      Set(ByVal value As String)
        _UserNames = value
      End Set
    End Property

    Private _UserGroups As String
    ''' <summary>
    ''' The backing field is _UserGroups and the XML attribute is "userGroups", but the property is
    ''' named GroupNames.
    ''' </summary>
    Public Property GroupNames As String
      Get
        Return _UserGroups
      End Get
      Set(ByVal value As String)
        _UserGroups = value
      End Set
    End Property

#End Region

    ''' <summary>
    ''' Passed to LoadByLoadType to choose which workflows to return, together with a TableId.
    ''' </summary>
    Public Enum LoadType
      ForEventManager
      ForManualStart
      ForBoth
    End Enum

    Private _ExternalSiteRelationType As WorkflowExternalSiteRelationType
    Public Property ExternalSiteRelationType As WorkflowExternalSiteRelationType
      Get
        Return _ExternalSiteRelationType
      End Get
      Set(value As WorkflowExternalSiteRelationType)
        Me._ExternalSiteRelationType = value
      End Set
    End Property

    ''' <summary>
    ''' Builds a readable permission list from the stored user and group strings by merging them and
    ''' dropping empty entries.
    ''' </summary>
    Public Function GetPermissionsString() As String
      ' The Replace call binds to the group string only, so "{GROUP}" markers in UserNames stay as
      ' they are. A Nothing UserNames counts as empty under the & operator, and a Nothing
      ' GroupNames is turned into String.Empty first.
      Dim permissionStr As String = UserNames & If(GroupNames, String.Empty).Replace("{GROUP}", Label.GetLabel("@General_Group"))
      ' Splits only on the exact two-character separator ", ". For example, "a, b, " becomes
      ' ["a","b"] and is joined back as "a, b", so a trailing separator disappears.
      Dim list As String() = permissionStr.Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
      Return String.Join(", ", list)
    End Function

    Public Shared Function LoadForExternalPublish(provider As Provider) As GartaNiaObjectList(Of Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Return provider.Workflow.LoadForExternalPublish
    End Function

    ''' <summary>
    ''' Loads the external-publish set once and splits it into three arrays by
    ''' ExternalSiteRelationType. Workflows with any other relation type end up in none of the
    ''' arrays.
    ''' </summary>
    Public Shared Sub LoadForExternalPublish(provider As Provider, ByRef PublishWorkflows() As Workflow, ByRef RepublishWorkflows() As Workflow, ByRef UnpublishWorkflows() As Workflow)
      If provider Is Nothing Then
        Throw New ArgumentNullException("provider")
      End If
      Dim wfList As GartaNiaObjectList(Of Workflow) = provider.Workflow.LoadForExternalPublish
      PublishWorkflows = wfList.Where(Function(w) w.ExternalSiteRelationType = WorkflowExternalSiteRelationType.Publish).ToArray
      RepublishWorkflows = wfList.Where(Function(w) w.ExternalSiteRelationType = WorkflowExternalSiteRelationType.Republish).ToArray
      UnpublishWorkflows = wfList.Where(Function(w) w.ExternalSiteRelationType = WorkflowExternalSiteRelationType.Unpublish).ToArray
    End Sub

    Public Property IsDeleted As Boolean

    Public Property IsNewWorkflow As Boolean

#Region " Created Columns "

    Public Property Created As Date
    ''' <summary>
    ''' Created is kept in UTC. The getter converts it to local time, and the setter converts a
    ''' local value back to UTC before storing it. A Date whose Kind is Unspecified is treated as
    ''' UTC by ToLocalTime and as local time by ToUniversalTime.
    ''' </summary>
    Public Property Created_LocalTime As Date
      Get
        Return Me.Created.ToLocalTime
      End Get
      Set(value As Date)
        Me.Created = value.ToUniversalTime
      End Set
    End Property

    Public Property CreatedBy As Integer

    Private _CreatedByUser As UserInformation
    ''' <summary>
    ''' Loaded once from CreatedBy and CreatedBy_DisplayName, then cached. Reload changes CreatedBy
    ''' but does not clear this cache.
    ''' </summary>
    Public Property CreatedByUser As UserInformation
      Get
        If Me._CreatedByUser Is Nothing Then
          Me._CreatedByUser = UserInformation.LoadById(MyBase.Provider, Me.CreatedBy, Me.CreatedBy_DisplayName)
        End If
        Return _CreatedByUser
      End Get
      Set(value As UserInformation)
        Me._CreatedByUser = value
      End Set
    End Property

    Public Const CreatedBy_NameMaxLength As Integer = 50
    Public Property CreatedBy_Name As String
    Public Property CreatedBy_DisplayName As String

#End Region

#Region " LastEdited Columns "

    Public Property LastEdited As Date
    Public Property LastEdited_LocalTime As Date
      Get
        Return Me.LastEdited.ToLocalTime
      End Get
      Set(value As Date)
        Me.LastEdited = value.ToUniversalTime
      End Set
    End Property

    Public Property LastEditedBy As Integer

    Private _LastEditedByUser As UserInformation
    ''' <summary>
    ''' Loaded once from LastEditedBy and LastEditedBy_Name, then cached in the same way as
    ''' CreatedByUser.
    ''' </summary>
    Public Property LastEditedByUser As UserInformation
      Get
        If Me._LastEditedByUser Is Nothing Then
          Me._LastEditedByUser = UserInformation.LoadById(MyBase.Provider, Me.LastEditedBy, Me.LastEditedBy_Name)
        End If
        Return Me._LastEditedByUser
      End Get
      Set(value As UserInformation)
        Me._LastEditedByUser = value
      End Set
    End Property

    Public Property LastEditedBy_Name As String

    Public Property LastEditedBy_DisplayName As String

#End Region

#Region " Publish Columns "

    ''' <summary>
    ''' Depends only on PublishedBy being positive; the Published date and PublishedVersion are not
    ''' checked.
    ''' </summary>
    Public ReadOnly Property IsPublished As Boolean
      Get
        Return Me.PublishedBy > 0
      End Get
    End Property

    Public Property Published As Date
    Public Property PublishedBy As Integer
    Private _PublishedByUser As UserInformation
    Public Property PublishedByUser As UserInformation
      Get
        If Me._PublishedByUser Is Nothing Then
          Me._PublishedByUser = UserInformation.LoadById(MyBase.Provider, Me.PublishedBy, Me.PublishedBy_Name)
        End If

        Return _PublishedByUser
      End Get
      Set(value As UserInformation)
        _PublishedByUser = value
      End Set
    End Property
    Public Const PublishedBy_NameMaxLength As Integer = 50
    Public Property PublishedBy_Name As String
    Public Property PublishedBy_DisplayName As String
    Public Property Published_LocalTime As DateTime
      Get
        Return Me.Published.ToLocalTime
      End Get
      Set(value As DateTime)
        Me.Published = value.ToUniversalTime
      End Set
    End Property
    ''' <summary>
    ''' Starts at 0. FromXml overwrites it only when the "publishedVersion" attribute is present.
    ''' </summary>
    Public Property PublishedVersion As Integer = 0

#End Region

#End Region

    ''' <summary>
    ''' Returns only Name, without the table label that DisplayName adds, and Nothing when no name
    ''' is set.
    ''' </summary>
    Public Overrides Function ToString() As [String]
      Return Name
    End Function

  End Class
End Namespace
