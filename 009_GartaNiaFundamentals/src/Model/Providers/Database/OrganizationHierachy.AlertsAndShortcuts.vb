' Loads the current user's document and file alerts through stored procedures keyed on the user
' id, and maps each result row onto a hierarchy item. It also answers shortcut queries and fills
' custom explorer column values for organizational units and their folders. For alerts, a _DR
' helper opens a reader that closes its connection on close. A typed row wrapper sits around that
' reader, and each row goes to the FillProperties overload that matches the item and row types.
' The alert loaders close the wrapper in Finally.
#Region "Imports"

Imports SigningEnums

Imports GartaNia.Fundamentals.Model.HierachyItems
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports Newtonsoft.Json
#End Region

Namespace Model.Providers.Database
  Partial Public Class OrganizationHierachy
    Inherits Providers.OrganizationHierachy

#Region "Alerts"

    ''' <summary>
    ''' Builds the document alert list for DatabaseProvider.UserId and returns it sorted by
    ''' DisplayName in ascending order; an empty result gives an empty list.
    ''' </summary>
    Private Function LoadDocumentAlerts() As GartaNiaObjectList(Of HierarchyItem)

      Dim fileList As New GartaNiaObjectList(Of HierarchyItem)

      Dim dr As OrganizationHierachy.OrganizationHierachy_LoadDocumentAlerts

      Try

        ' The helper opens the connection before the wrapper exists. If the helper or the wrapper
        ' constructor throws, dr stays Nothing, which is why the Finally block checks it.
        dr = New OrganizationHierachy.OrganizationHierachy_LoadDocumentAlerts(OrganizationHierachy_LoadDocumentAlerts_DR)

        While dr.Read()

          Dim documentItem = New HierachyItems.Organization.Document(DatabaseProvider)

          ' The argument types pick the Document overload of FillProperties, so each row becomes
          ' one fully populated Document.
          FillProperties(documentItem, dr)

          fileList.Add(documentItem)

        End While

      Finally

        If dr IsNot Nothing Then dr.Close()

      End Try

      ' The sort runs after the reader is closed, so the connection is not held open during it.
      fileList.Sort("DisplayName", System.ComponentModel.ListSortDirection.Ascending)

      Return fileList

    End Function

    ''' <summary>
    ''' The reader is opened with CloseConnection, so the caller owns the connection through the
    ''' reader and must close the reader to release it.
    ''' </summary>
    Private Function OrganizationHierachy_LoadDocumentAlerts_DR() As SqlDataReader

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("OrganizationHierachy_LoadDocumentAlerts", connection)

      command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

    ''' <summary>
    ''' Maps one document alert row onto a Document. Several user names are resolved per row through
    ''' UserInformation.LoadById, so each row can cost extra lookups.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.Document, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadDocumentAlerts)
      With ObjectData

        .Id = dr.DocumentId
        .ParentId = dr.RefNodeId
        .ParentType = dr.NodeType
        .DisplayName = dr.Title
        .CheckedOutToId = dr.CheckOutTo 'CheckOutTo is an accountId i.e. a personId
        .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckOutTo)
        .Extension = dr.Extension
        .Created = dr.Created
        ' The stored name from the row is passed along with the id, and the display name is then
        ' taken from the loaded user.
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited

        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName

        .LastEditedBy_Id = dr.LastEditedBy
        .Type = NodeType.WorkingMaterialElement
        ' The row's Description is used when it is not empty; otherwise its Summary is used. A
        ' deleted document later overwrites either one.
        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.Summary
        Else
          .Summary = dr.Description
        End If
        ' The attachment count is the sum of direct attachments and attachments reached through
        ' shortcuts.
        .Attachments = dr.Attachments + dr.ShortCutAttachments
        .FileId = dr.FileId
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion
        .Number = dr.Number
        .Published = dr.Published
        .PublishedBy = dr.PublishedBy

        .PublishedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName

        ' IsOffline is stored as an integer in the row, so any nonzero value means offline.
        .IsOffline = (dr.IsOffline <> 0)
        .PathToPreview = dr.PathToPreview
        .PathToThumbnail = dr.PathToThumbnail
        .ImageSize = dr.ImageSize
        .DeletedDate = dr.DeletedDate
        .Deleted = dr.Deleted
        .DeletedById = dr.DeletedBy
        .DeletedRefNodeId = dr.DeletedRefNodeId
        .DeletedRefNodeType = dr.DeletedNodeType
        .DeletedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DeletedBy, "")

        .ReadOnlyExtension = dr.ReadOnlyExtension
        .TypeName = dr.TypeName
        .HasNotes = dr.HasNotes
        .Link = dr.Link
        .LinkType = dr.LinkType
        .DocumentTypeId = dr.DocumentTypeId
        .TasksCount = dr.TasksCount
        .FileSize = dr.FileSize

        ' FullOffline is read only for offline documents; every other document gets NotSet,
        ' whatever the column holds.
        If .IsOffline Then
          .OfflineState = dr.FullOffline
        Else
          .OfflineState = OfflineState.NotSet
        End If

        ' For deleted documents, Summary is replaced with a location taken from the
        ' backslash-separated string GetPathString builds for the item, trimmed differently for
        ' template folders and other parents.
        If .Deleted Then

          .Summary = GartaNia.Fundamentals.Model.PathElement.GetPathString(DatabaseProvider, .Id, NodeType.WorkingMaterialElement, False, False)

          If GartaNia.Fundamentals.Model.Nodes.TemplateBase.IsTempleteFolderType(.DeletedRefNodeType) Then

            ' A reference id of 0 shows the global label and -1 the mail templates label; neither
            ' uses the path string.
            If .DeletedRefNodeId = 0 Then

              .Summary = Label.GetLabel("@General_Global", DatabaseProvider)

            ElseIf .DeletedRefNodeId = -1 Then

              .Summary = Label.GetLabel("@General_MailTemplates", DatabaseProvider)

            Else

              ' Drops the last segment, then drops one more or clears the text if no backslash is
              ' left. For example, "A\B\C" becomes "A\B" and then "A", while "A\B" becomes "A" and
              ' then empty. A backslash at index 0 does not count, because the test is greater
              ' than zero.
              If .Summary.LastIndexOf("\") > 0 Then 'Document Template
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              End If

              If .Summary.LastIndexOf("\") > 0 Then 'Folder Template
                .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
              Else
                .Summary = String.Empty
              End If

            End If

          Else

            ' Removes the first segment. With no backslash, IndexOf returns -1, so Substring(0)
            ' keeps the whole text. The next two lines trim up to two trailing segments: "R\X\Y\D"
            ' becomes "X\Y\D", then "X\Y", then "X".
            .Summary = .Summary.Substring(.Summary.IndexOf("\") + 1)
            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))
            If .Summary.LastIndexOf("\") > 0 Then .Summary = .Summary.Substring(0, .Summary.LastIndexOf("\"))

          End If

        End If

        .FileStatusId = dr.FileStatus

        ' A FileId of -1 marks the item as a custom template; any other id is a plain document.
        If .FileId = -1 Then
          .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.CustomTemplate
        Else
          .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.Document
        End If
        .MailListId = dr.MailListId
        .CheckOutDate = dr.CheckOutDate
        .AmountOfNewItems = dr.AmountOfNewItems
        .StatusId = dr.Status
        .DocumentType = dr.Type

        ' This check must come after the FileId check so that a merge source template under a
        ' working material element overrides the usage type chosen there.
        If dr.Type = Enums.DocumentType.MergeSourceTemplate AndAlso .ParentType = NodeType.WorkingMaterialElement Then
          .DocumentUsageType = GartaNia.Fundamentals.Model.HierachyItems.Organization.Document.DocumentUsageTypes.MergeSourceTemplate
        End If

        .StatusId = dr.Status
        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource <> 0
        .OutlookItemKind = dr.OutlookItemKind
        .HasShortcut = dr.HasShortcut
        .AgendaItemId = dr.AgendaItemId


        .LatestActiveVersion_Approved = dr.LatestActiveVersion_Approved
        .IsInProcessSigning = dr.IsInProcessSigning
        .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
        .CertifiedBySigning = dr.CertifiedBySigning
        .ParentFileIsLocked = dr.ParentFileIsLocked

      End With
    End Sub

    ''' <summary>
    ''' Same reader pattern as the document alerts, but the result is not sorted, and every item is
    ''' marked as not a shortcut after its properties are filled.
    ''' </summary>
    Private Function LoadFileAlerts() As GartaNiaObjectList(Of HierarchyItem)

      Dim fileList As New GartaNiaObjectList(Of HierarchyItem)

      Dim dr As OrganizationHierachy.OrganizationHierachy_LoadFilesAlerts

      Try

        dr = New OrganizationHierachy.OrganizationHierachy_LoadFilesAlerts(OrganizationHierachy_LoadFilesAlerts_DR)

        While dr.Read()

          Dim fileItem = New HierachyItems.Organization.File(DatabaseProvider)

          FillProperties(fileItem, dr)
          fileItem.IsShortCut = False

          fileList.Add(fileItem)

        End While

      Finally

        If dr IsNot Nothing Then dr.Close()

      End Try

      Return fileList

    End Function

    ''' <summary>
    ''' Maps one file alert row onto a File. DisplayName is produced by the formatter from Title,
    ''' Number and DisplayNamePattern, so those three must be assigned before it.
    ''' </summary>
    Private Overloads Sub FillProperties(ByVal ObjectData As HierachyItems.Organization.File, ByVal dr As OrganizationHierachy.OrganizationHierachy_LoadFilesAlerts)

      With ObjectData

        .Id = dr.FileID
        .ParentId = dr.RefNodeId
        .ParentType = dr.NodeType
        .Title = dr.Title
        .DisplayNamePattern = dr.DisplayNamePattern
        .Number = dr.Number
        .DisplayName = OUItemNameFormatter.GetFileName(.Title, .Number, .DisplayNamePattern)
        .Created = dr.Created
        .CreatedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
        .CreatedBy_Id = dr.CreatedBy
        .LastEdited = dr.LastEdited

        .LastEditedBy_Name = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
        .LastEditedBy_Id = dr.LastEditedBy

        .Type = NodeType.FileElement
        .Summary = dr.Summary
        ' Here the row value is assigned to IsOffline directly, with no integer comparison as in
        ' the document mapping.
        .IsOffline = dr.IsOffline
        .TypeName = dr.TypeName
        .HasNotes = dr.HasNotes
        .FileTypeId = dr.FileTypeId
        .TasksCount = dr.TasksCount

        ' As with documents, FullOffline is only used when the file is offline.
        If .IsOffline Then
          .OfflineState = dr.FullOffline
        Else
          .OfflineState = OfflineState.NotSet
        End If

        .StatusId = dr.Status
        .SynchronizeSource = dr.SynchronizeSource
        .AmountOfNewItems = dr.AmountOfNewItems
        .HasWebPage = dr.HasWebPage

      End With

    End Sub

    ''' <summary>
    ''' Same structure as the document helper: the caller must close the returned reader, which also
    ''' closes the connection.
    ''' </summary>
    Private Function OrganizationHierachy_LoadFilesAlerts_DR() As SqlDataReader

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("OrganizationHierachy_LoadFileAlerts", connection)

      command.Parameters.Add("@userId", SqlDbType.Int).Value = DatabaseProvider.UserId
      command.CommandType = CommandType.StoredProcedure

      connection.Open()
      Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function

#End Region

#Region "Shortcuts"

    ''' <summary>
    ''' objectType is converted to a table id before it is sent, but parentType is passed as its raw
    ''' enum value. The answer is the procedure's return code, and any nonzero value becomes True.
    ''' </summary>
    Public Overrides Function ShortcutExists(ByVal parentId As Integer, ByVal parentType As Enums.NodeType, ByVal objectId As Integer, ByVal objectType As Enums.NodeType) As Boolean


      Dim objectTableId As Enums.TableId = Enums.Convert.NodeTypeToTableId(objectType, True)
      Dim tableName As String = String.Empty

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("OrganizationHierachy_ShortcutExists", connection)

      Try

        command.Parameters.Add("@parentId", SqlDbType.Int).Value = parentId
        command.Parameters.Add("@parentType", SqlDbType.Int).Value = parentType
        command.Parameters.Add("@objectId", SqlDbType.Int).Value = objectId
        command.Parameters.Add("@objectType", SqlDbType.Int).Value = objectTableId

        ' A ReturnValue parameter captures the procedure's RETURN value, which is readable after
        ' execution.
        command.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

        command.CommandType = CommandType.StoredProcedure

        connection.Open()
        command.ExecuteNonQuery()
        connection.Close()

      Finally

        ' Covers the failure path. Closing an already closed SqlConnection is allowed, so the
        ' second close after success does no harm.
        connection.Close()

      End Try

      ' The parameter value stays on the command after the connection closes, so it can be read
      ' here.
      Return CBool(command.Parameters("@ReturnValue").Value)

    End Function


    ''' <summary>
    ''' Asks the database where shortcuts to the object exist and loads each location with LoadById,
    ''' using that row's NodeId and NodeType. The list keeps the order the procedure returns.
    ''' </summary>
    Public Overrides Function LoadShortcutLocations(objectId As Integer, objectType As Enums.NodeType) As GartaNiaObjectList(Of HierachyItems.HierarchyItem)

      Dim List As New GartaNiaObjectList(Of HierachyItems.HierarchyItem)

      Dim nodeId As Integer
      Dim relatedNodeType As Enums.NodeType

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("ShortCut_LoadRelated", connection)

      command.Parameters.Add("@objectId", SqlDbType.Int).Value = objectId
      command.Parameters.Add("@tableId", SqlDbType.Int).Value = Enums.Convert.NodeTypeToTableId(objectType, True)
      command.CommandType = CommandType.StoredProcedure

      Dim dr As SqlDataReader

      connection.Open()
      dr = command.ExecuteReader(CommandBehavior.CloseConnection)

      Try
        While dr.Read()

          nodeId = CInt(dr("NodeId"))
          relatedNodeType = CType(CInt(dr("NodeType")), Enums.NodeType)

          List.Add(LoadById(nodeId, relatedNodeType, 0, 0, 0, "", "", "", False))

        End While
      Finally
        ' Because the reader was opened with CloseConnection, closing it also closes the
        ' connection.
        dr.Close()
      End Try

      Return List

    End Function
#End Region

    ''' <summary>
    ''' Computes custom explorer column values for an organizational unit and stores clones of the
    ''' descriptors on it. If columns is Nothing, the unit is left unchanged.
    ''' </summary>
    Private Overloads Sub FillCustomColumnProperties(ByVal OU As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnit, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), ByVal fieldNameType As Dictionary(Of String, Enums.Designer.BaseFieldType), ByVal dateFormat As String, ByVal timeFormat As String, ByVal explorerViewRowCount As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer)

      If columns IsNot Nothing Then
        Dim explorerColumnDescriptorResponse As New GartaNiaDictionary(Of Integer, String)
        Dim explorerColumnDescriptors As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
        For Each explorerColumnDescriptor In columns
          Dim fieldNameValue As New Dictionary(Of String, String)
          For Each field In explorerColumnDescriptor.Fields
            ' fieldNameType is looked up by the lower-cased field name, so its keys must be lower
            ' case. The field is stored under its original casing, and the first value for a
            ' duplicate name wins.
            If fieldNameType.ContainsKey(field.ToLower()) Then
              Dim value As String
              ' Only system fields get a value, computed from the unit with the given offsets and
              ' formats; every other known field type gets an empty string.
              If fieldNameType(field.ToLower()) = Enums.Designer.BaseFieldType.SystemField Then
                value = GetSystemFieldValue(Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(field), OU, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat)
              Else
                value = String.Empty
              End If

              If Not fieldNameValue.ContainsKey(field) Then
                fieldNameValue.Add(field, value)
              End If
            End If
          Next

          ' Value is read after SetValue, so the response records the value computed from this
          ' unit's fields.
          explorerColumnDescriptor.SetValue(fieldNameValue, explorerViewRowCount, DatabaseProvider)
          explorerColumnDescriptors.Add(explorerColumnDescriptor.Clone(False))
          explorerColumnDescriptorResponse.Add(explorerColumnDescriptor.ExplorerColumnDescriptorId, explorerColumnDescriptor.Value)
        Next
        ' Replaces the unit's CustomColumns outright instead of merging with existing ones.
        OU.CustomColumns = explorerColumnDescriptors
        OU.AddExplorerColumnDescriptorResponse(explorerColumnDescriptorResponse)
      End If

    End Sub

    ''' <summary>
    ''' Mirrors the organizational unit overload for a folder, so any change to one should be made
    ''' to both.
    ''' </summary>
    Private Overloads Sub FillCustomColumnProperties(ByVal OUFolder As GartaNia.Fundamentals.Model.HierachyItems.Organization.OrganizationalUnitFolder, columns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor), ByVal fieldNameType As Dictionary(Of String, Enums.Designer.BaseFieldType), ByVal dateFormat As String, ByVal timeFormat As String, ByVal explorerViewRowCount As Integer, ByVal localOffsetHoursSummer As Integer, ByVal localOffsetHoursWinter As Integer)

      If columns IsNot Nothing Then
        Dim explorerColumnDescriptorResponse As New GartaNiaDictionary(Of Integer, String)
        Dim explorerColumnDescriptors As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor)
        For Each explorerColumnDescriptor In columns
          Dim fieldNameValue As New Dictionary(Of String, String)
          For Each field In explorerColumnDescriptor.Fields
            If fieldNameType.ContainsKey(field.ToLower()) Then
              Dim value As String
              If fieldNameType(field.ToLower()) = Enums.Designer.BaseFieldType.SystemField Then
                value = GetSystemFieldValue(Model.MetaForms.Field.GetBuiltInFieldEnumValueFromString(field), OUFolder, localOffsetHoursSummer, localOffsetHoursWinter, dateFormat, timeFormat)
              Else
                value = String.Empty
              End If

              If Not fieldNameValue.ContainsKey(field) Then
                fieldNameValue.Add(field, value)
              End If
            End If
          Next

          explorerColumnDescriptor.SetValue(fieldNameValue, explorerViewRowCount, DatabaseProvider)
          explorerColumnDescriptors.Add(explorerColumnDescriptor.Clone(False))
          explorerColumnDescriptorResponse.Add(explorerColumnDescriptor.ExplorerColumnDescriptorId, explorerColumnDescriptor.Value)
        Next
        OUFolder.CustomColumns = explorerColumnDescriptors
        OUFolder.AddExplorerColumnDescriptorResponse(explorerColumnDescriptorResponse)
      End If

    End Sub

  End Class
End Namespace
