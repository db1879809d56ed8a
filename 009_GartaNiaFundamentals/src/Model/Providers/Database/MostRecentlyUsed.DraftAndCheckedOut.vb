' Loads a user's recently used items from SQL Server stored procedures and turns each result row
' into a MostRecentlyUsedDocument, MostRecentlyUsedFile or MostRecentlyUsedTemplate, and also
' deletes such entries. Each list follows the same path: a private _DR function opens a
' connection, runs one stored procedure for Provider.UserId and returns a SqlDataReader opened
' with CommandBehavior.CloseConnection. The public Load method wraps that reader in a typed row
' class, creates one item per row and passes it to the FillProperties overload that matches the
' wrapper type, then closes the wrapper in Finally. Each FillProperties fills the shared base
' fields first, then casts the item to its concrete type for type-specific fields, so the item the
' caller creates must match the row's type. Lookups of the check-out user and the agenda item run
' once per row while the reader is still open.
Imports GartaNia.Fundamentals.Model.HierachyItems.Organization
Imports GartaNia.Fundamentals.Model.UsageLists
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Hierachy

Imports CommonEnums
Imports NodeType = GartaNia.Fundamentals.Enums.NodeType
Imports CommonClasses
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Providers
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Partial Public Class MostRecentlyUsed
    Inherits Providers.MostRecentlyUsed

    ''' <summary>
    ''' Maps one row of the most-frequently-used wrapper; unlike the other overloads it records
    ''' TimesUsed rather than LastUsed and sets no TypeId. The overload is picked at compile time
    ''' from the wrapper's static type, so each reader class needs its own FillProperties.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadMFUDocumentsAndFiles)
      With ObjectData
        .TimesUsed = dr.TimesUsed
        .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)
        .RecordId = dr.recordid
        .ParentId = dr.ParentId
        .ParentType = CType(dr.ParentType, NodeType)
        .IsOffline = dr.IsOffline
        ' FullOffline is read only for offline rows; every other row gets OfflineState.NotSet,
        ' whatever the column holds.
        If .IsOffline Then
          .OfflineState = CType(dr.FullOffline, OfflineState)
        Else
          .OfflineState = OfflineState.NotSet
        End If
        .TypeName = dr.TypeName


        ' Only File rows get a formatted name built from DisplayName, Number and
        ' DisplayNamePattern; Document rows keep the raw name here and may have the extension
        ' added further down.
        If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
          .DisplayName = OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
        Else
          .DisplayName = dr.DisplayName
        End If

        .StatusId = dr.Status
      End With

      Select Case ObjectData.MostRecentlyUsedType
        Case MostRecentlyUsedId.Document
          ' This cast assumes the caller created a MostRecentlyUsedDocument for a Document row;
          ' any other object makes CType throw InvalidCastException.
          With CType(ObjectData, MostRecentlyUsedDocument)

            'Fill in document information
            .CheckedOutToUserId = dr.CheckedOutToUserId

            ' Summary prefers Description and falls back to summary only when Description is
            ' Nothing or "". For example, Description "" with summary "Q3 figures" gives Summary
            ' "Q3 figures".
            If String.IsNullOrEmpty(dr.Description) Then
              .Summary = dr.summary
            Else
              .Summary = dr.Description
            End If

            .FileId = dr.FileId
            .FileSize = dr.FileSize
            .HasAttachment = dr.HasAttachment
            .Extension = dr.Extension
            .MajorVersion = dr.MajorVersion
            .MinorVersion = dr.MinorVersion
            .AttachmentCount = dr.AttachmentCount


            ' A CheckedOutToUserId of 0 means nobody holds the document, so no user lookup is done
            ' and CheckedOutTo stays unset; any other id costs one extra load per row.
            If dr.CheckedOutToUserId <> 0 Then
              .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)
            End If

            .ReadOnlyExtension = dr.ReadOnlyExtension
            .Link = dr.Link
            .LinkType = dr.LinkType
            .Number = dr.Number
            .Title = dr.DisplayName
            ' Extension is assigned a second time here, just before it is read by
            ' NeedShowExtension, so the check always sees this row's value.
            .Extension = dr.Extension

            ' The extension is appended directly, with no separator added, so DisplayName "Budget"
            ' becomes "Budget" & Extension, while Title keeps the plain "Budget" copied above.
            If Global.GartaNia.Fundamentals.Model.Document.NeedShowExtension(.Extension) Then
              .DisplayName &= .Extension
            End If

            .CheckOutDate = dr.CheckOutDate

            .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource

            ' This check comes after the shared block, so for a linked document it overrides the
            ' IsOffline and OfflineState values set from the row.
            If .IsLinkedDocument Then
              .IsOffline = False
              .OfflineState = OfflineState.NotSet
            End If
            .FileStatusId = dr.FileStatusId

            .AgendaItemId = dr.AgendaItemId

            'Load agendaItem if linked
            If .AgendaItemId > 0 Then
              ' Runs only when AgendaItemId is positive, so 0 or a negative id leaves AgendaItem
              ' unset. Each such row triggers a separate load.
              .AgendaItem = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
            End If

            .UseAsSource = dr.UseAsSource
            .Locked = dr.Locked
            .ParentFileIsLocked = dr.ParentFileIsLocked

            .OutlookItemKind = dr.OutlookItemKind

            .SigningRoleTypeId = dr.SigningRoleTypeId
            .SkipRequestSigningForm = dr.SkipRequestSigningForm
            .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
            .IsInProcessSigning = dr.IsInProcessSigning

            .IsInFavourites = dr.IsInFavourites

            .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
            ' Here the raw column is converted explicitly to SigningEnums.SigningType, whereas the
            ' other overloads assign CertifiedBySigning directly.
            .CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)

            .OneDriveId = dr.OneDriveId

            .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite
          End With


        ' For files, DisplayName was already formatted in the shared block, and Title keeps the
        ' unformatted name from the row.
        Case MostRecentlyUsedId.File
          With CType(ObjectData, MostRecentlyUsedFile)
            .Summary = dr.summary
            .SynchronizeSource = dr.SynchronizeSource
            .Number = dr.Number
            .DisplayNamePattern = dr.DisplayNamePattern
            .Title = dr.DisplayName
            .HasWebPage = dr.HasWebPage
            .HasAgendaFolder = dr.HasAgendaFolder
            .Locked = dr.Locked

            .IsInFavourites = dr.IsInFavourites

            .FileStatusIconId = dr.FileStatusIconId
            .FileTypeIconId = dr.FileTypeIconId

          End With

      End Select
    End Sub

    ''' <summary>
    ''' Returns an open reader that the caller must close, because closing it also closes the
    ''' connection through CloseConnection. If ExecuteReader throws, the connection is closed and
    ''' the exception is rethrown. If cn.Open throws, no connection is ever open.
    ''' </summary>
    Private Function LoadMostFrequentlyUsedDocumentsAndFiles_DR(ByVal numberOfDocuments As Integer, ByVal numberOfFiles As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_SelectMFU", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId

      ' The document and file limits are passed as separate parameters, so the procedure receives
      ' one row cap for each kind.
      cmd.Parameters.Add("@DocumentRecords", SqlDbType.Int).Value = numberOfDocuments
      cmd.Parameters.Add("@FileRecords", SqlDbType.Int).Value = numberOfFiles

      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Builds the draft list in the order the reader returns rows; an empty result gives an empty
    ''' list. A row with an unrecognised type code stops the whole load, and no partial list is
    ''' returned.
    ''' </summary>
    Public Overrides Function LoadDraftDocuments(ByVal numberOfDocuments As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim items As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim dr As LoadMyDraftDocuments = Nothing

      Try
        ' Building the reader inside Try means a failure in LoadMyDraftDocuments_DR leaves dr as
        ' Nothing, so Finally skips Close instead of dereferencing it.
        dr = New LoadMyDraftDocuments(LoadMyDraftDocuments_DR(numberOfDocuments))

        While dr.Read()
          Dim item As MostRecentlyUsedBaseItem = Nothing

          ' The raw codes 1, 3 and 0 choose the Document, File and Template classes.
          ' FillProperties then switches on the same value converted to MostRecentlyUsedId, so
          ' both mappings must agree or the cast inside FillProperties fails.
          Select Case dr.MostRecentlyUsedType
            Case 1
              item = New MostRecentlyUsedDocument(DatabaseProvider)
            Case 3
              item = New MostRecentlyUsedFile(DatabaseProvider)
            Case 0
              item = New MostRecentlyUsedTemplate(DatabaseProvider)
          End Select

          ' Any code other than 1, 3 or 0 leaves item as Nothing and throws; the reader is still
          ' closed by Finally.
          If item Is Nothing Then Throw New Exception("Unknown type")

          FillProperties(item, dr)
          items.Add(item)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return items

    End Function

    ''' <summary>
    ''' Same connection and cleanup contract as the other _DR functions: the caller owns the
    ''' returned reader, and closing it closes the connection.
    ''' </summary>
    Private Function LoadMyDraftDocuments_DR(ByVal numberOfDocuments As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_SelectMyDrafts", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId

      cmd.Parameters.Add("@NumberOfDocuments", SqlDbType.Int).Value = numberOfDocuments

      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try


    End Function

    ''' <summary>
    ''' Maps one draft row. Compared with the most-frequently-used overload it adds LastUsed,
    ''' TypeId, Created, LastEdited, DocumentType, CreatedBy and HasShortcut, and it sets no
    ''' AttachmentCount or FileStatusId.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadMyDraftDocuments)

      With ObjectData
        .LastUsed = dr.LastUsed
        .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)

        ' The display name is set before the extension check below, so for documents the later
        ' append works on the raw name.
        If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
          .DisplayName = OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
        Else
          .DisplayName = dr.DisplayName
        End If

        .RecordId = dr.recordid
        .ParentId = dr.ParentId
        .ParentType = CType(dr.ParentType, NodeType)
        .IsOffline = dr.IsOffline
        If .IsOffline Then
          .OfflineState = CType(dr.FullOffline, OfflineState)
        Else
          .OfflineState = OfflineState.NotSet
        End If
        .TypeName = dr.TypeName
        .TypeId = dr.TypeId
        .StatusId = dr.Status
      End With

      ' Template rows match neither case, so they carry only the shared fields set above.
      Select Case ObjectData.MostRecentlyUsedType
        Case MostRecentlyUsedId.Document
          With CType(ObjectData, MostRecentlyUsedDocument)

            'Fill in document information
            .CheckedOutToUserId = dr.CheckedOutToUserId

            If String.IsNullOrEmpty(dr.Description) Then
              .Summary = dr.summary
            Else
              .Summary = dr.Description
            End If

            .FileId = dr.FileId
            .FileSize = dr.FileSize
            .HasAttachment = dr.HasAttachment
            .Extension = dr.Extension
            .MajorVersion = dr.MajorVersion
            .MinorVersion = dr.MinorVersion
            .AttachmentCount = dr.AttachmentCount


            If dr.CheckedOutToUserId <> 0 Then
              .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)
            End If

            .ReadOnlyExtension = dr.ReadOnlyExtension
            .Link = dr.Link

            .LinkType = dr.LinkType

            .Number = dr.Number
            .Title = dr.DisplayName
            .Extension = dr.Extension

            ' Same rule as elsewhere: the extension is concatenated with no separator, and Title
            ' keeps the name without it.
            If GartaNia.Fundamentals.Model.Document.NeedShowExtension(.Extension) Then
              .DisplayName &= .Extension
            End If

            .CheckOutDate = dr.CheckOutDate
            .Description = dr.Description
            .Created = dr.Created
            .LastEdited = dr.LastEdited
            .DocumentType = dr.DocumentType
            .CreatedBy = dr.CreatedBy
            .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
            ' Placed after Link and LinkType are assigned, and it overrides the offline values
            ' from the shared block.
            If .IsLinkedDocument Then
              .IsOffline = False
              .OfflineState = OfflineState.NotSet
            End If

            .HasShortcut = dr.HasShortcut


            .AgendaItemId = dr.AgendaItemId
            ' A positive AgendaItemId loads the agenda item while this reader is still open; 0 or
            ' less skips the lookup.
            If .AgendaItemId > 0 Then
              .AgendaItem = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
            End If

            .OutlookItemKind = dr.OutlookItemKind

            .SigningRoleTypeId = dr.SigningRoleTypeId
            .SkipRequestSigningForm = dr.SkipRequestSigningForm
            .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
            .IsInProcessSigning = dr.IsInProcessSigning

            .IsInFavourites = dr.IsInFavourites

            .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
            .CertifiedBySigning = dr.CertifiedBySigning

            .Locked = dr.Locked

            .ParentFileIsLocked = dr.ParentFileIsLocked

            .OneDriveId = dr.OneDriveId

            .UseAsSource = dr.UseAsSource
            .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite

          End With


        Case MostRecentlyUsedId.File
          ' For files, Status is copied from the same Status column that already fed StatusId in
          ' the shared block.
          With CType(ObjectData, MostRecentlyUsedFile)

            'Fill in file information
            .Summary = dr.summary

            .SynchronizeSource = dr.SynchronizeSource

            .Number = dr.Number
            .DisplayNamePattern = dr.DisplayNamePattern
            .Title = dr.DisplayName
            .Description = dr.Description
            .Status = dr.Status
            .FileId = dr.FileId
            .CreatedBy = dr.CreatedBy
            .HasChildren = dr.HasChildren
            .HasDocuments = dr.HasDocuments
            .HasShortcut = dr.HasShortcut

            .IsInFavourites = dr.IsInFavourites

          End With
      End Select
    End Sub

    ''' <summary>
    ''' Treats every row as a document: no type code is checked and only MostRecentlyUsedDocument is
    ''' created. The two flags go to the procedure unchanged as bit parameters.
    ''' </summary>
    Public Overrides Function LoadCheckedOutDocuments(ByVal loadTemplatesOnCheckOut As Boolean, ByVal loadAllAgendaDocumentsOnCheckOut As Boolean, ByVal numberOfDocuments As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim items As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim dr As LoadMyCheckedOutDocuments = Nothing


      Try
        ' The reader is opened inside Try so that Finally can close it after a mapping error. If
        ' opening fails, dr is still Nothing and nothing needs closing.
        dr = New LoadMyCheckedOutDocuments(LoadMyCheckedOutDocuments_DR(loadTemplatesOnCheckOut, loadAllAgendaDocumentsOnCheckOut, numberOfDocuments))

        While dr.Read()
          Dim item As MostRecentlyUsedDocument

          item = New MostRecentlyUsedDocument(DatabaseProvider)
          FillProperties(item, dr)
          items.Add(item)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try
      Return items

    End Function

    ''' <summary>
    ''' Passes the two Boolean flags as SqlDbType.Bit and the row limit as Int. The returned reader
    ''' owns the connection.
    ''' </summary>
    Private Function LoadMyCheckedOutDocuments_DR(ByVal loadTemplatesOnCheckOut As Boolean, ByVal loadAllAgendaDocumentsOnCheckOut As Boolean, ByVal numberOfDocuments As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_SelectMyCheckedOut", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId
      cmd.Parameters.Add("@LoadTemplatesOnCheckOut", SqlDbType.Bit).Value = loadTemplatesOnCheckOut
      cmd.Parameters.Add("@LoadAllAgendaDocumentsOnCheckOut", SqlDbType.Bit).Value = loadAllAgendaDocumentsOnCheckOut
      cmd.Parameters.Add("@NumberOfDocuments", SqlDbType.Int).Value = numberOfDocuments

      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try

    End Function

    ''' <summary>
    ''' Maps one checked-out row. Unlike the other overloads it never formats DisplayName with
    ''' GetFileName, because every row is handled as a document. It also sets no AttachmentCount or
    ''' FileStatusId, but adds CheckOutPath.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadMyCheckedOutDocuments)

      With ObjectData
        .LastUsed = dr.LastUsed
        .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)
        .DisplayName = dr.DisplayName
        .RecordId = dr.recordid
        .ParentId = dr.ParentId
        .ParentType = CType(dr.ParentType, NodeType)
        .IsOffline = dr.IsOffline
        If .IsOffline Then
          .OfflineState = CType(dr.FullOffline, OfflineState)
        Else
          .OfflineState = OfflineState.NotSet
        End If
        .TypeName = dr.TypeName
        .TypeId = dr.TypeId
        .StatusId = dr.Status
      End With


      ' The cast is not guarded by a Select Case, so it relies on LoadCheckedOutDocuments always
      ' creating a MostRecentlyUsedDocument.
      With CType(ObjectData, MostRecentlyUsedDocument)

        'Fill in document information
        .CheckedOutToUserId = dr.CheckedOutToUserId

        If String.IsNullOrEmpty(dr.Description) Then
          .Summary = dr.summary
        Else
          .Summary = dr.Description
        End If

        .FileId = dr.FileId
        .FileSize = dr.FileSize
        .HasAttachment = dr.HasAttachment
        .Extension = dr.Extension
        .MajorVersion = dr.MajorVersion
        .MinorVersion = dr.MinorVersion

        ' As in the other overloads, 0 means not checked out and skips the user lookup.
        If dr.CheckedOutToUserId <> 0 Then
          .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)
        End If

        .ReadOnlyExtension = dr.ReadOnlyExtension
        .Link = dr.Link
        .LinkType = dr.LinkType

        .Number = dr.Number
        .Title = dr.DisplayName
        .Extension = dr.Extension

        ' DisplayName here is the raw row name, so it becomes that name followed directly by
        ' Extension whenever NeedShowExtension is true.
        If GartaNia.Fundamentals.Model.Document.NeedShowExtension(.Extension) Then
          .DisplayName &= .Extension
        End If

        .CheckOutDate = dr.CheckOutDate
        .Description = dr.Description
        .Created = dr.Created
        .LastEdited = dr.LastEdited
        .DocumentType = dr.DocumentType
        .CreatedBy = dr.CreatedBy
        .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
        If .IsLinkedDocument Then
          .IsOffline = False
          .OfflineState = OfflineState.NotSet
        End If
        .HasShortcut = dr.HasShortcut
        ' CheckOutPath is filled only by this overload, from the checked-out procedure's row.
        .CheckOutPath = dr.CheckOutPath


        .AgendaItemId = dr.AgendaItemId
        ' Agenda items load per row, only for positive ids.
        If .AgendaItemId > 0 Then
          .AgendaItem = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
        End If

        .OutlookItemKind = dr.OutlookItemKind

        .SigningRoleTypeId = dr.SigningRoleTypeId
        .SkipRequestSigningForm = dr.SkipRequestSigningForm
        .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
        .IsInProcessSigning = dr.IsInProcessSigning

        .IsInFavourites = dr.IsInFavourites

        .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
        .CertifiedBySigning = dr.CertifiedBySigning

        .Locked = dr.Locked

        .ParentFileIsLocked = dr.ParentFileIsLocked

        .OneDriveId = dr.OneDriveId

        .UseAsSource = dr.UseAsSource

        .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite

      End With
    End Sub

    ''' <summary>
    ''' Always creates a MostRecentlyUsedDocument for each row, whatever MostRecentlyUsedType the
    ''' row reports, and returns them in reader order.
    ''' </summary>
    Public Overrides Function LoadMostRecentlyUsedDocumentsByDocumentFormat(ByVal numberOfDocuments As Integer, ByVal documentFormatId As Integer) As GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim items As New GartaNiaObjectList(Of MostRecentlyUsedBaseItem)

      Dim dr As LoadMRUDocumentsByDocumentFormat = Nothing

      Try
        ' The filter and row limit go straight to the procedure. The wrapper is closed in Finally
        ' even when a row fails to map.
        dr = New LoadMRUDocumentsByDocumentFormat(LoadMostRecentlyUsedDocumentsByDocumentFormat_DR(numberOfDocuments, documentFormatId))

        While dr.Read()
          Dim item As New MostRecentlyUsedDocument(DatabaseProvider)

          FillProperties(item, dr)
          items.Add(item)
        End While
      Finally
        If Not dr Is Nothing Then dr.Close()
      End Try

      Return items

    End Function

    ''' <summary>
    ''' Maps one row filtered by document format. This is the only overload shown that sets
    ''' PermissionRootRecordId, PermissionRootTableId and PACReferenceId.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As MostRecentlyUsedBaseItem, ByVal dr As LoadMRUDocumentsByDocumentFormat)

      With ObjectData
        .LastUsed = dr.LastUsed
        .MostRecentlyUsedType = CType(dr.MostRecentlyUsedType, MostRecentlyUsedId)
        ' If a row reports File, the name is formatted as a file name. Because the Select below
        ' has no File case, that document object then keeps only the shared fields.
        If .MostRecentlyUsedType = MostRecentlyUsedId.File Then
          .DisplayName = OUItemNameFormatter.GetFileName(dr.DisplayName, dr.Number, dr.DisplayNamePattern)
        Else
          .DisplayName = dr.DisplayName
        End If
        .RecordId = dr.recordid
        .ParentId = dr.ParentId
        .ParentType = CType(dr.ParentType, NodeType)
        .IsOffline = dr.IsOffline
        If .IsOffline Then
          .OfflineState = CType(dr.FullOffline, OfflineState)
        Else
          .OfflineState = OfflineState.NotSet
        End If
        .TypeName = dr.TypeName
        .TypeId = dr.TypeId
        .StatusId = dr.Status
        .PermissionRootRecordId = dr.PermissionRootRecordId
        .PermissionRootTableId = dr.PermissionRootTableId
      End With

      Select Case ObjectData.MostRecentlyUsedType
        Case MostRecentlyUsedId.Document
          With CType(ObjectData, MostRecentlyUsedDocument)

            'Fill in document information
            .CheckedOutToUserId = dr.CheckedOutToUserId

            If String.IsNullOrEmpty(dr.Description) Then
              .Summary = dr.summary
            Else
              .Summary = dr.Description
            End If

            .FileId = dr.FileId
            .FileSize = dr.FileSize
            .HasAttachment = dr.HasAttachment
            .Extension = dr.Extension
            .MajorVersion = dr.MajorVersion
            .MinorVersion = dr.MinorVersion
            .AttachmentCount = dr.AttachmentCount


            If dr.CheckedOutToUserId <> 0 Then
              .CheckedOutTo = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CheckedOutToUserId)
            End If

            .ReadOnlyExtension = dr.ReadOnlyExtension
            .Link = dr.Link
            .LinkType = dr.LinkType

            .Number = dr.Number
            .Title = dr.DisplayName
            .Extension = dr.Extension

            ' The extension is appended only after Extension is assigned just above. Title keeps
            ' the name without it.
            If GartaNia.Fundamentals.Model.Document.NeedShowExtension(.Extension) Then
              .DisplayName &= .Extension
            End If

            .CheckOutDate = dr.CheckOutDate
            .Description = dr.Description
            .Created = dr.Created
            .LastEdited = dr.LastEdited
            .DocumentType = dr.DocumentType
            .CreatedBy = dr.CreatedBy
            .IsUsedAsLetterMergeSource = dr.DocumentIsUsedAsLetterMergeSource
            ' Evaluated after Link and LinkType are set, and it resets the offline fields for
            ' linked documents.
            If .IsLinkedDocument Then
              .IsOffline = False
              .OfflineState = OfflineState.NotSet
            End If
            .HasShortcut = dr.HasShortcut

            .FileStatusId = dr.FileStatusId

            .PACReferenceId = dr.PACReferenceId

            .AgendaItemId = dr.AgendaItemId
            ' One agenda lookup per row with a positive AgendaItemId.
            If .AgendaItemId > 0 Then
              .AgendaItem = DatabaseProvider.AgendaItem.LoadById(.AgendaItemId)
            End If

            .OutlookItemKind = dr.OutlookItemKind

            .SigningRoleTypeId = dr.SigningRoleTypeId
            .SkipRequestSigningForm = dr.SkipRequestSigningForm
            .SkipSigningMarkerEditor = dr.SkipSigningMarkerEditor
            .IsInProcessSigning = dr.IsInProcessSigning

            .IsInFavourites = dr.IsInFavourites

            .EnvelopesSubStatusesBitSum = dr.EnvelopesSubStatusesBitSum
            .CertifiedBySigning = dr.CertifiedBySigning

            .Locked = dr.Locked

            .ParentFileIsLocked = dr.ParentFileIsLocked

            .OneDriveId = dr.OneDriveId

            .UseAsSource = dr.UseAsSource

            .IsPublishedOnExternalSite = dr.IsPublishedOnExternalSite

          End With

      End Select
    End Sub

    Private Function LoadMostRecentlyUsedDocumentsByDocumentFormat_DR(ByVal numberOfDocuments As Integer,
                                                                      ByVal documentFormatId As Integer) As SqlDataReader

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_SelectMRUByDocumentFormat", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = Provider.UserId

      cmd.Parameters.Add("@DocumentRecords", SqlDbType.Int).Value = numberOfDocuments
      cmd.Parameters.Add("@DocumentFormatId", SqlDbType.Int).Value = documentFormatId

      cmd.CommandType = CommandType.StoredProcedure

      cn.Open()
      Try
        Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        cn.Close()
        Throw
      End Try
    End Function

    ''' <summary>
    ''' Removes all entries of one MostRecentlyUsedId kind for the given user. It uses the userId
    ''' argument rather than Provider.UserId. The enum is sent as its Int value.
    ''' </summary>
    Public Overrides Sub Delete(ByVal userId As Integer, ByVal MRUId As MostRecentlyUsedId)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_DeleteByUserIdMRUId", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      cmd.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = MRUId

      cmd.CommandType = CommandType.StoredProcedure

      ' Finally closes the connection whether or not ExecuteNonQuery throws. Errors still reach
      ' the caller.
      cn.Open()
      Try
        cmd.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

    End Sub

    ''' <summary>
    ''' Removes a single entry identified by user, kind and RecordId; the procedure receives all
    ''' three as Int parameters.
    ''' </summary>
    Public Overloads Overrides Sub Delete(ByVal userId As Integer, ByVal mruId As MostRecentlyUsedId, ByVal recordId As Integer)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd As New SqlCommand("MostRecentlyUsed_DeleteRecord", cn)

      cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
      cmd.Parameters.Add("@MostRecentlyUsedId", SqlDbType.Int).Value = mruId
      cmd.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId

      cmd.CommandType = CommandType.StoredProcedure

      ' Same cleanup as the other Delete: the connection is closed in Finally, and exceptions
      ' propagate.
      cn.Open()
      Try
        cmd.ExecuteNonQuery()
      Finally
        cn.Close()
      End Try

    End Sub

  End Class
End Namespace
