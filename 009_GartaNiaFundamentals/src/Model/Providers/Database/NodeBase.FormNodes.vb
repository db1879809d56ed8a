' Builds tree levels for a database-backed node provider: places a form folder can be moved to,
' the forms designer tree, and general notification types. Each database-backed level has two
' parts. A private _DR method opens a SqlConnection, runs a stored procedure and returns a reader
' opened with CommandBehavior.CloseConnection. A loader wraps that reader in a nested typed
' reader, turns each row into a node, and closes the wrapper in a Finally block.
' Forms_LoadTreeLevel chooses its branch from the parent's node type and id, so one entry point
' serves virtual group levels, form lists and subform lists.
Imports System.Collections.Generic
Imports GartaNia.Fundamentals.Enums.Designer
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
Partial Public Class NodeBase
  Inherits GartaNia.Fundamentals.Model.Providers.Nodes.NodeBase

#Region " Overriden Functions and Private Functions "

#Region " Load All Nodes "

#Region " Folder "

  ''' <summary>
  ''' Returns one node per row for a single level of move targets under the given parent. The row's
  ''' NodeType column picks the concrete node class, and each class copies its own extra columns.
  ''' The properties shared by all nodes are set after the Select Case.
  ''' </summary>
  Private Function FormFolderMove(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim DR As NodeBase.GetFormFolderMoveSingleLevel = Nothing
    Dim NT As NodeType
    Dim Node As GartaNia.Fundamentals.Model.Nodes.NodeBase = Nothing

    Try
      ' If opening the reader throws, DR stays Nothing and the Finally block skips Close, so no
      ' half-built wrapper is touched.
      DR = New NodeBase.GetFormFolderMoveSingleLevel(Me.GetFormFolderMoveSingleLevel_DR(parentId, parentType))

      While DR.Read
        ' The raw NodeType column is cast once and reused, both to choose the node class and to
        ' set Node.NodeType further down.
        NT = CType(DR.NodeType, NodeType)

        Select Case NT
          Case NodeType.OU
            Node = New GartaNia.Fundamentals.Model.Nodes.OU(Me.DatabaseProvider)

          Case NodeType.OUFolder
            Node = New GartaNia.Fundamentals.Model.Nodes.OUFolder(Me.DatabaseProvider)
            ' An OU folder keeps the id of its owning OU, taken from the OUId column.
            CType(Node, GartaNia.Fundamentals.Model.Nodes.OUFolder).OUID = DR.OUId

          Case NodeType.File
            Node = New GartaNia.Fundamentals.Model.Nodes.File(Me.DatabaseProvider)
            With CType(Node, GartaNia.Fundamentals.Model.Nodes.File)
              .IsOffline = DR.IsOffline
              ' FullOffline is read only for offline files. Online files get NotSet, so a value
              ' left in FullOffline for an online file is never shown.
              If .IsOffline Then
                .OfflineState = CType(DR.FullOffline, OfflineState)
              Else
                .OfflineState = OfflineState.NotSet
              End If

              .Status = DR.Status
              .Locked = DR.Locked

              .HasWebPage = DR.HasWebPage
            End With

          Case NodeType.FileFolder
            Node = New GartaNia.Fundamentals.Model.Nodes.FileFolder(Me.DatabaseProvider)
            With CType(Node, GartaNia.Fundamentals.Model.Nodes.FileFolder)
              ' The IsImageFolder column is cast straight to the FolderTypes enum, so its stored
              ' values must match that enum's members.
              .FolderType = CType(DR.IsImageFolder, GartaNia.Fundamentals.Model.FileFolder.FolderTypes)
              .FileId = DR.FileId

              .IsOffline = DR.IsOffline
              If .IsOffline Then
                ' This follows the same rule as for files: the offline state comes from
                ' FullOffline only when IsOffline is true.
                .OfflineState = CType(DR.FullOffline, OfflineState)
              Else
                .OfflineState = OfflineState.NotSet
              End If

              .FileStatusId = DR.Status

              .ParentFileIsLocked = DR.ParentFileIsLocked
            End With

          Case NodeType.Form
            ' Rows of type Form become FormFolder nodes, which carry the parent file id, its
            ' status and its lock flag.
            Node = New GartaNia.Fundamentals.Model.Nodes.FormFolder(Me.DatabaseProvider)

            With CType(Node, GartaNia.Fundamentals.Model.Nodes.FormFolder)
              .FileId = DR.FileId
              .FileStatusId = DR.Status

              .ParentFileIsLocked = DR.ParentFileIsLocked
            End With

        End Select

        If Node Is Nothing Then
          Throw New Exception(String.Format("Node is Nothing, called with illegal NodeType {0}", NT.ToString()))
        Else
          ' Every move target is marked as having children, so the tree can offer to expand it
          ' without loading the next level first.
          Node.HasChildren = True

          If TypeOf Node Is GartaNia.Fundamentals.Model.Nodes.File Then
            'By default Filename set in MainName node, 
            'but here since on a form the files should be shown as Number | Filename | DisplayName they set that here.
            Node.Name = Model.HierachyItems.Organization.OUItemNameFormatter.
              GetFileName(DR.Name, DR.Number, DR.DisplayNamePattern)
          Else
            Node.Name = DR.Name
          End If
          Node.Id = DR.Id
          ' Rows the current user may not move into are still listed, but as disabled nodes, so
          ' the structure stays visible.
          Node.Disabled = Not DR.PermissionToMoveToThis
          Node.NodeType = NT

          ' Nodes are added in the order the stored procedure returns its rows. No sorting happens
          ' here.
          nodeList.Add(Node)
        End If

      End While
    Finally
      If DR IsNot Nothing Then
        ' Close is reached on every exit path. Because the underlying reader was opened with
        ' CloseConnection, the connection stays open until the reader is closed.
        DR.Close()
      End If
    End Try

    Return nodeList
  End Function

  ''' <summary>
  ''' Parent id, current user id and parent node type are sent as ints to
  ''' FormFolder_MoveToSingleLevel. The connection is not disposed here: the returned reader owns
  ''' it, and the caller must close that reader.
  ''' </summary>
  Private Function GetFormFolderMoveSingleLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As Microsoft.Data.SqlClient.SqlDataReader
    Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
    Dim CMD As New Microsoft.Data.SqlClient.SqlCommand("FormFolder_MoveToSingleLevel", cn)

    CMD.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
    CMD.Parameters.Add("@UserId", SqlDbType.Int).Value = Me.DatabaseProvider.CurrentUser.UserId
    CMD.Parameters.Add("@ParentNodeType", SqlDbType.Int).Value = CInt(parentType)
    CMD.CommandType = CommandType.StoredProcedure

    cn.Open()

    ' CommandBehavior.CloseConnection ties the connection's lifetime to the reader, which lets
    ' this method return without keeping a reference to cn.
    Return CMD.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

#End Region

#Region " Forms "

  ''' <summary>
  ''' Chooses how to build a designer tree level from the parent. A FormGroup parent with one of
  ''' four designer ids gets a fixed set of group nodes. A DesignerFormGroup parent gets the stored
  ''' forms of that type and kind. A DesignerModelForm parent gets its subforms. Any other parent
  ''' yields an empty list.
  ''' </summary>
  Private Function Forms_LoadTreeLevel(ByVal parentId As Integer,
                                       ByVal parentType As NodeType,
                                       ByVal kind As Enums.Designer.FormKind
                                       ) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    ' The literal id 11 is tested before the FormType comparisons, so if any of those FormType
    ' values were also 11, this branch would win.
    If parentType = NodeType.FormGroup AndAlso parentId = 11 Then
      nodeList.AddRange(Me.Forms_LoadDesignerVirtualLevel(parentId, parentType))
    ElseIf parentType = NodeType.FormGroup AndAlso parentId = FormType.MetaFormsMobileDesigner Then
      nodeList.AddRange(Me.Forms_LoadDesignerMobileVirtualLevel(parentId, parentType))
    ElseIf parentType = NodeType.FormGroup AndAlso parentId = FormType.MetaFormsTabletDesigner Then
      nodeList.AddRange(Me.Forms_LoadDesignerTabletVirtualLevel(parentId, parentType))
    ElseIf parentType = NodeType.FormGroup AndAlso parentId = FormType.MetaFormsDnweDesigner Then
      nodeList.AddRange(Me.Forms_LoadDesignerDnweVirtualLevel(parentId, parentType))
    ElseIf parentType = NodeType.DesignerFormGroup Then
      ' At this level the parent id itself is read as the FormType whose forms are listed. The
      ' kind argument is passed on unchanged, both to the query and to every node.
      Dim selectedFormType As FormType = CType(parentId, FormType)

      Dim DR As NodeBase.FormsByType = Nothing
      ' The id stays -1 for every form type except Letters, so the default-template flag is only
      ' ever computed for Letters.
      Dim defaultTemplateDesignId As Integer = -1

      Try
        DR = New NodeBase.FormsByType(Me.FormsByType_DR(selectedFormType, kind))
        If selectedFormType = Enums.Designer.FormType.Letters Then
          Dim settingsObject As New Settings(Me.DatabaseProvider)
          ' Setting values are loaded before GetDefaultTemplateDesign reads the default template
          ' design id from them.
          Model.Setting.Value.LoadNew(Me.DatabaseProvider, Nothing)
          defaultTemplateDesignId = Model.Setting.Values.GetDefaultTemplateDesign(True)
        End If

        While DR.Read
          ' Rows with FormUsage 1 are listed only when the license has the GartaNiaDesigner module.
          ' Rows with any other usage are always listed.
          If DR.FormUsage <> 1 OrElse Me.License.HasModule(Model.License.LicenseType.GartaNiaDesigner) Then
            ' Each form node records the selected type and kind, which is what a later subform
            ' load or designer action works from.
            Dim Node As GartaNia.Fundamentals.Model.Nodes.NodeBase = New GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode(Me.DatabaseProvider)
            CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).FormType = selectedFormType
            CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).FormKind = kind
            Node.Id = DR.Id

            Dim formLabel As String = DR.Label
            ' A label that starts with "@" is a label key and is resolved through Label.GetLabel.
            ' Other labels are shown as they are. For example, name "Invoice" with label "Main"
            ' gives "Invoice (Main)", and an empty label gives "Invoice ()".
            If Not String.IsNullOrEmpty(formLabel) AndAlso formLabel.StartsWith("@") Then
              formLabel = Fundamentals.Label.GetLabel(formLabel, Me.DatabaseProvider)
            End If
            Node.Name = DR.Name & " (" & formLabel & ")"
            Node.Parent = parentId
            Node.ParentNodeType = parentType

            If selectedFormType = Enums.Designer.FormType.Letters Then
              ' Only the form whose id equals the configured default template design is flagged.
              ' Every other Letters form is set to False explicitly.
              If Node.Id = defaultTemplateDesignId Then
                CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).IsDefaultTemplateDesign = True
              Else
                CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).IsDefaultTemplateDesign = False
              End If
            End If

            ' Forms at this level are never start forms. Start forms are recognised only among
            ' subforms, in the DesignerModelForm branch.
            CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).IsStartForm = False
            CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).IsDefault = DR.IsDefault
            CType(Node, GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode).FormUsage = CType(DR.FormUsage, FormUsage)

            ' Whether the node can expand depends on its form type, not on whether subforms exist,
            ' so a form whose type supports subforms may open to an empty level.
            Node.HasChildren = Model.MetaForms.Form.SupportSubForms(selectedFormType)

            nodeList.Add(Node)
          End If

        End While
      Finally
        If DR IsNot Nothing Then
          DR.Close()
        End If
      End Try
    ElseIf parentType = NodeType.DesignerModelForm Then
      ' Subforms come from Form.LoadByParentId sorted by name. Unlike the level above, no license
      ' filtering on FormUsage applies here, and FormKind is not set on these nodes.
      Dim dnForms As GartaNiaObjectList(Of Model.MetaForms.Form) =
        Model.MetaForms.Form.LoadByParentId(Me.DatabaseProvider, parentId, Global.GartaNia.Fundamentals.Model.MetaForms.Form.SortType.ByName)

      For Each dnForm As Model.MetaForms.Form In dnForms
        Dim node As New GartaNia.Fundamentals.Model.Nodes.DesignerModelFormNode(Me.DatabaseProvider)
        node.FormType = dnForm.Type
        node.Id = dnForm.FormId
        ' A form counts as a start form only when it supports subforms and is also marked as a
        ' start form. Either flag alone gives False.
        If dnForm.IsSupportSubForms AndAlso dnForm.IsStartForm Then
          node.IsStartForm = True
        Else
          node.IsStartForm = False
        End If
        node.IsDefault = dnForm.IsDefault

        Dim formLabel As String = dnForm.Label
        If Not String.IsNullOrEmpty(formLabel) AndAlso formLabel.StartsWith("@") Then
          formLabel = Fundamentals.Label.GetLabel(formLabel, Me.DatabaseProvider)
        End If
        node.Name = dnForm.Name & " (" & formLabel & ")"

        node.Parent = parentId
        node.ParentNodeType = parentType
        ' Subforms that support subforms are expandable themselves, so this branch is reused for
        ' every deeper level.
        node.HasChildren = dnForm.IsSupportSubForms

        nodeList.Add(node)
      Next
    End If

    ' If the parent matched no branch, the list comes back empty rather than Nothing.
    Return nodeList
  End Function

  ''' <summary>
  ''' Builds the General designer level: up to ten group nodes in a fixed order, from Files to
  ''' CheckInDoc. Each one is added only if the current user has the General_MetaFormsFiles
  ''' administrative function.
  ''' </summary>
  Private Function Forms_LoadDesignerVirtualLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    'Note: Until next As is behaving in a weird way, when used with the Permissions it should not be commented into one row.

    'Add files
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Files, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Documents
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Documents, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Letters
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Letters, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Tasks 
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Tasks, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Organization
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Organization, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Persons
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Persons, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Workflow Forms
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.WorkFlowForms, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Users
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Users, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    'Add Mailing list
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.MailingLists, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
      ' CheckInDoc shares the mailing-list permission block, so it is added right after
      ' MailingLists under the same check.
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.CheckInDoc, GartaNia.Fundamentals.Enums.Designer.FormKind.General))
    End If

    Return nodeList
  End Function

  ''' <summary>
  ''' The mobile designer level offers only Files and Documents groups. Both carry the
  ''' MetaFormsMobileDesigner kind, so the forms loaded under them are queried with that kind.
  ''' </summary>
  Private Function Forms_LoadDesignerMobileVirtualLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    'Note: Until next As is behaving in a weird way, when used with the Permissions it should not be commented into one row.

    'Add files
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Files, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsMobileDesigner))
    End If

    'Add Documents
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Documents, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsMobileDesigner))
    End If

    Return nodeList
  End Function

  ''' <summary>
  ''' The tablet level offers only Files and Documents groups, of kind MetaFormsTabletDesigner. They
  ''' are gated by the same permission as the other levels.
  ''' </summary>
  Private Function Forms_LoadDesignerTabletVirtualLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    'Note: Until next As is behaving in a weird way, when used with the Permissions it should not be commented into one row.

    'Add files
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Files, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsTabletDesigner))
    End If

    'Add Documents
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Documents, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsTabletDesigner))
    End If

    Return nodeList
  End Function

  ''' <summary>
  ''' The Dnwe level offers Files, Documents and Users groups, each of kind MetaFormsDnweDesigner
  ''' and under the same permission check.
  ''' </summary>
  Private Function Forms_LoadDesignerDnweVirtualLevel(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)
    Dim nodeList As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Nodes.NodeBase)

    'Note: Until next As is behaving in a weird way, when used with the Permissions it should not be commented into one row.

    'Add files
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Files, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsDnweDesigner))
    End If

    'Add Documents
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Documents, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsDnweDesigner))
    End If

    'Add Users
    If GartaNia.Fundamentals.Model.Permission.AdministrativeFunction.HasPermission(Me.DatabaseProvider, Me.DatabaseProvider.CurrentUser.UserId, GartaNia.Fundamentals.Enums.Function.General_MetaFormsFiles) Then
      nodeList.Add(Me.CreateGroupNode(parentId, parentType, FormType.Users, GartaNia.Fundamentals.Enums.Designer.FormKind.MetaFormsDnweDesigner))
    End If

    Return nodeList
  End Function

  ''' <summary>
  ''' Creates a virtual group node under the given parent. The form type and kind it carries decide
  ''' what the next level queries. No Id is set, and HasChildren is always True so the group can be
  ''' expanded.
  ''' </summary>
  Private Function CreateGroupNode(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal type As FormType, ByVal kind As Enums.Designer.FormKind) As Model.Nodes.DesignerFormGroupNode
    Return New Model.Nodes.DesignerFormGroupNode(Me.DatabaseProvider) With {
      .FormType = type,
      .FormKind = kind,
      .Name = Me.GetGroupNodeName(type),
      .Parent = parentId,
      .ParentNodeType = parentType,
      .HasChildren = True
    }
  End Function

  ''' <summary>
  ''' Maps a form type to a localized group caption through label keys. Form types without a case
  ''' here get an empty name.
  ''' </summary>
  Private Function GetGroupNodeName(ByVal type As FormType) As String
    Select Case type
      Case FormType.Files
        Return Label.GetLabel("@File_Files", Me.DatabaseProvider)
      Case FormType.Documents
        Return Label.GetLabel("@General_Documents", Me.DatabaseProvider)
      Case FormType.Letters
        Return Label.GetLabel("@General_Templates", Me.DatabaseProvider)
      Case FormType.Organization
        Return Label.GetLabel("@General_Companies", Me.DatabaseProvider)
      Case FormType.Persons
        Return Label.GetLabel("@addressbook_persons", Me.DatabaseProvider)
      Case FormType.WorkFlowForms
        Return Label.GetLabel("@WorkflowFlow_WorkFlowForm", Me.DatabaseProvider)
      Case FormType.MailingLists
        Return Label.GetLabel("@General_LetterMailingListProperties", Me.DatabaseProvider)
      Case FormType.Tasks
        Return Label.GetLabel("@Task_Tasks", Me.DatabaseProvider)
      Case FormType.Users
        Return Label.GetLabel("@License_Users", Me.DatabaseProvider)
      Case FormType.CheckInDoc
        Return Label.GetLabel("@CheckInDoc", Me.DatabaseProvider)
      Case Else
        Return String.Empty
    End Select
  End Function

  ''' <summary>
  ''' Runs Form_SelectByTypeAndKind with the form type, the kind and a ByName sort, each passed as
  ''' an int. As with the other _DR methods, the returned reader owns the open connection.
  ''' </summary>
  Private Function FormsByType_DR(ByVal selectedFormType As Enums.Designer.FormType, ByVal selectedFormKind As Enums.Designer.FormKind) As Microsoft.Data.SqlClient.SqlDataReader
    Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
    Dim CMD As New Microsoft.Data.SqlClient.SqlCommand("Form_SelectByTypeAndKind", cn)
    CMD.CommandType = CommandType.StoredProcedure
    CMD.Parameters.Add("@Type", SqlDbType.Int).Value = selectedFormType
    CMD.Parameters.Add("@SortType", SqlDbType.Int).Value = Model.MetaForms.Form.SortType.ByName
    CMD.Parameters.Add("@FormKind", SqlDbType.Int).Value = selectedFormKind

    cn.Open()

    Return CMD.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

#End Region

#End Region

#Region " GeneralNotification "

  ''' <summary>
  ''' Answers only when the parent is a FormGroup whose id equals the GeneralNotification form type,
  ''' and then lists every notification type under it. For any other parent, execution falls past
  ''' End If and the function returns Nothing, its default value, so callers must handle Nothing as
  ''' well as an empty list.
  ''' </summary>
  Private Function GeneralNotificationTypeNode_LoadTreeLevel(parentId As Integer, parentType As NodeType) As GartaNiaObjectList(Of Model.Nodes.NodeBase)
    If parentType = NodeType.FormGroup AndAlso parentId = Enums.Designer.FormType.GeneralNotification Then
      Dim nodeList As New GartaNiaObjectList(Of Model.Nodes.NodeBase)

      Dim DR As NodeBase.GeneralNotificationTypeNodeTreeLevel = Nothing
      Try
        DR = New NodeBase.GeneralNotificationTypeNodeTreeLevel(Me.GeneralNotificationTypeNodeTreeLevel_DR(parentId, parentType))

        While DR.Read()
          Dim node As New Model.Nodes.GeneralNotificationTypeNode(Me.DatabaseProvider)
          ' Name and id come from the row. Parent and parent node type are set afterwards from the
          ' arguments, because the row does not carry them.
          Me.GeneralNotificationTypeNode_FillProperties(node, DR)

          node.Parent = parentId
          node.ParentNodeType = parentType

          nodeList.Add(node)
        End While
      Finally
        If DR IsNot Nothing Then
          DR.Close()
        End If
      End Try
      Return nodeList

    End If
  End Function

  Private Sub GeneralNotificationTypeNode_FillProperties(ObjectData As Model.Nodes.GeneralNotificationTypeNode, dr As GeneralNotificationTypeNodeTreeLevel)
    With ObjectData
      ' A name that starts with "@" is treated as a label key and localized. Any other name is
      ' used as it is.
      If dr.Name.StartsWith("@") Then
        .Name = Label.GetLabel(dr.Name, Me.DatabaseProvider)
      Else
        .Name = dr.Name
      End If

      ' The node id is the notification type's own id, not a form id.
      .Id = dr.GeneralNotificationTypeId
    End With
  End Sub

  ''' <summary>
  ''' Returns every general notification type. The parentId and parentType arguments are accepted
  ''' but not sent, because GeneralNotificationType_SelectAll is called without parameters.
  ''' </summary>
  Private Function GeneralNotificationTypeNodeTreeLevel_DR(ByVal parentId As Integer, ByVal parentType As NodeType) As Microsoft.Data.SqlClient.SqlDataReader
    Dim cn As New Microsoft.Data.SqlClient.SqlConnection(Me.DatabaseProvider.ConnectionString)
    Dim cmd As New Microsoft.Data.SqlClient.SqlCommand("GeneralNotificationType_SelectAll", cn)
    cmd.CommandType = CommandType.StoredProcedure

    cn.Open()
    Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
  End Function

#End Region

#End Region

End Class
End Namespace
