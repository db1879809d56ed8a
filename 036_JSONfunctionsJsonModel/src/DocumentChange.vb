' Builds a JSON-ready record of one document change by pairing each current document field with
' its earlier value in a matching "_before" property. CreateJsonModelObject fills both halves from
' two document objects that the caller supplies. ApproveModel then compares the pairs to decide
' whether anything changed, and SerializeToJson writes out the whole object with both halves. Call
' CreateJsonModelObject first, because ApproveModel reads only the fields that the factory sets.
' Custom data and parties are converted and compared through shared helpers rather than field by
' field.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Helpers
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports JSON_functions.helpers
Imports Newtonsoft.Json

''' <summary>
''' Overrides the base model's starter-user property, serialization and approval check so that one
''' object carries both the current and the earlier state of a document.
''' </summary>
Public Class DocumentChange
   Inherits GartaNiaJsonModelObject


#Region "properties"

   ''' <summary>
   ''' DocumentId and NodeId both receive document.Id, so they always hold the same value after the
   ''' factory runs.
   ''' </summary>
   Public Property DocumentId As Integer
   Public Property NodeId As Integer
   ''' <summary>
   ''' The factory never assigns this and ApproveModel never compares it, so it stays Document
   ''' unless a caller sets it.
   ''' </summary>
   Public Property NodeType As Enums.NodeType = Enums.NodeType.Document
   Public Property ParentId As Integer
   Public Property ParentType As Enums.NodeType
   Public Property Type As Enums.DocumentType = Enums.DocumentType.None
   Public Property Title As String
   Public Property Status As Integer
   Public Property Extension As String
   ''' <summary>
   ''' CategoryId is filled from the document's DocumentTypeId, and DocumentType from its
   ''' DocumentDirection, not from a field with the same name.
   ''' </summary>
   Public Property CategoryId As Integer
   Public Property DocumentType As Enums.DocumentDirection
   Public Property Description As String
   Public Property LatestVersion As String
   ''' <summary>
   ''' The Created and LastEdited groups are serialized but left out of ApproveModel, so an edit
   ''' that only touches these does not count as a change.
   ''' </summary>
   Public Property Created As DateTime
   Public Property CreatedBy As Integer
   Public Property CreatedByDisplayName As String
   Public Property LastEdited As DateTime
   Public Property LastEditedBy As Integer
   Public Property LastEditedByDisplayName As String
   Public Property Published As DateTime
   Public Property PublishedBy As Integer
   Public Property PublishedByDisplayName As String
   Public Property CustomData As Dictionary(Of String, Object)
   ''' <summary>
   ''' Filled from the document's FileId.
   ''' </summary>
   Public Property CaseId As Integer
   Public Property TemplateId As Integer
   Public Property Summary As String
   Public Property Number As String
   ''' <summary>
   ''' The empty default is always replaced by document.Link when the factory builds the object.
   ''' </summary>
   Public Property Link As String = ""
   Public Property LinkType As Enums.LinkType
   Public Property Locked As Boolean
   Public Property IdentityType As Integer
   Public Property IdentityValue As String
   Public Property IdentityContactId As Integer
   ''' <summary>
   ''' IsRecycled mirrors document.Deleted and IsDiscarded mirrors InDiscardingRecycleBin.
   ''' </summary>
   Public Property IsRecycled As Boolean
   Public Property IsDiscarded As Boolean

   Public Property Parties As List(Of Part)
   ''' <summary>
   ''' Set by the factory to starterId when it is positive; otherwise it falls back to
   ''' provider.UserId (for example, starterId 0 gives the provider's user).
   ''' </summary>
   Public Overrides Property WebHookStarterUserId As Integer


   '   hier de BEFORE
   Public Property DocumentId_before As Integer
   ''' <summary>
   ''' Each "_before" property uses the same source field and conversion as its current counterpart,
   ''' which is what keeps the pairwise comparison in ApproveModel meaningful.
   ''' </summary>
   Public Property NodeId_before As Integer
   Public Property NodeType_before As Enums.NodeType = Enums.NodeType.Document
   Public Property ParentId_before As Integer
   Public Property ParentType_before As Enums.NodeType
   Public Property Type_before As Enums.DocumentType = Enums.DocumentType.None
   Public Property Title_before As String
   Public Property Status_before As Integer
   Public Property Extension_before As String
   Public Property CategoryId_before As Integer
   Public Property DocumentType_before As Enums.DocumentDirection
   Public Property Description_before As String
   Public Property LatestVersion_before As String
   Public Property Created_before As DateTime
   Public Property CreatedBy_before As Integer
   Public Property CreatedByDisplayName_before As String
   Public Property LastEdited_before As DateTime
   Public Property LastEditedBy_before As Integer
   Public Property LastEditedByDisplayName_before As String
   Public Property Published_before As DateTime
   Public Property PublishedBy_before As Integer
   Public Property PublishedByDisplayName_before As String
   Public Property CustomData_before As Dictionary(Of String, Object)
   Public Property CaseId_before As Integer
   Public Property TemplateId_before As Integer
   Public Property Summary_before As String
   Public Property Number_before As String
   Public Property Link_before As String = ""
   Public Property LinkType_before As Enums.LinkType
   Public Property Locked_before As Boolean
   Public Property IdentityType_before As Integer
   Public Property IdentityValue_before As String
   Public Property IdentityContactId_before As Integer
   Public Property IsRecycled_before As Boolean
   Public Property IsDiscarded_before As Boolean

   Public Property Parties_before As List(Of Part)

#End Region

   '  only generates the 'after' object
   '  the 'before object' must be provided by the program
   Public Shared Function CreateJsonModelObject(provider As Provider, document As GartaNia.Fundamentals.Model.Document, documentBefore As GartaNia.Fundamentals.Model.Document,
                                                Optional starterId As Integer = 0) As DocumentChange
      ' Both documents are required, so callers must handle a Nothing result instead of a
      ' half-filled object.
      If document Is Nothing OrElse documentBefore Is Nothing Then Return Nothing
      ' The "@mailroom_noversion" marker is matched after ToLower, so any casing of it becomes an
      ' empty LatestVersion. IIf evaluates both of its branches and returns Object, which is why
      ' CInt wraps it.
      Dim res As New DocumentChange With
         {
            .DocumentId = document.Id,
            .NodeId = document.Id,
            .ParentId = document.ParentId,
            .ParentType = document.ParentType,
            .Type = document.Type,
            .Title = document.Title,
            .Status = document.Status,
            .Extension = document.Extension,
            .CategoryId = document.DocumentTypeId,
            .DocumentType = document.DocumentDirection,
            .Description = document.Description,
            .LatestVersion = If(document.LatestVersion.ToString().ToLower() = "@mailroom_noversion", "", document.LatestVersion.ToString()),
            .Created = document.Created,
            .CreatedBy = document.CreatedBy,
            .CreatedByDisplayName = document.CreatedBy_DisplayName,
            .LastEdited = document.LastEdited,
            .LastEditedBy = document.LastEditedBy,
            .LastEditedByDisplayName = document.LastEditedBy_DisplayName,
            .Published = document.Published,
            .PublishedBy = document.PublishedBy,
            .PublishedByDisplayName = document.PublishedBy_DisplayName,
            .CaseId = document.FileId,
            .TemplateId = document.TemplateId,
            .Summary = document.Summary,
            .Number = document.Number,
            .Link = document.Link,
            .LinkType = document.LinkType,
            .Locked = document.Locked,
            .IdentityType = document.IdentityType,
            .IdentityValue = document.IdentityValue,
            .IdentityContactId = document.IdentityContactId,
            .IsRecycled = document.Deleted,
            .IsDiscarded = document.InDiscardingRecycleBin,
            .CustomData = GetDictionaryFromCustomDataXml(provider, document.CustomData, False),
            .WebHookStarterUserId = CInt(IIf(starterId > 0, starterId, provider.UserId))
         }

      ' parties
      res.Parties = New List(Of Part)
      ' Parties always ends up as a list, empty when the document has no parts, so the later
      ' parties comparison never receives Nothing from this path.
      Dim docParts As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part) = document.Parts
      If docParts IsNot Nothing Then
         For Each pterm As GartaNia.Fundamentals.Model.Part.Part In docParts
            res.Parties.Add(Part.CreateJsonModelObject(pterm))
         Next
      End If


      ' dan de 'before'-handling 
      res.DocumentId_before = documentBefore.Id
      res.NodeId_before = documentBefore.Id
      res.ParentId_before = documentBefore.ParentId
      res.ParentType_before = documentBefore.ParentType
      res.Type_before = documentBefore.Type
      res.Title_before = documentBefore.Title
      res.Status_before = documentBefore.Status
      res.Extension_before = documentBefore.Extension
      res.CategoryId_before = documentBefore.DocumentTypeId
      res.DocumentType_before = documentBefore.DocumentDirection
      res.Description_before = documentBefore.Description
      ' Uses the same marker-to-empty rule as the current LatestVersion, so a document that stays
      ' unversioned compares equal ("" against "").
      res.LatestVersion_before = If(documentBefore.LatestVersion.ToString().ToLower() = "@mailroom_noversion", "", documentBefore.LatestVersion.ToString())
      res.Created_before = documentBefore.Created
      res.CreatedBy_before = documentBefore.CreatedBy
      res.CreatedByDisplayName_before = documentBefore.CreatedBy_DisplayName
      res.LastEdited_before = documentBefore.LastEdited
      res.LastEditedBy_before = documentBefore.LastEditedBy
      res.LastEditedByDisplayName_before = documentBefore.LastEditedBy_DisplayName
      res.Published_before = documentBefore.Published
      res.PublishedBy_before = documentBefore.PublishedBy
      res.PublishedByDisplayName_before = documentBefore.PublishedBy_DisplayName
      res.CaseId_before = documentBefore.FileId
      res.TemplateId_before = documentBefore.TemplateId
      res.Summary_before = documentBefore.Summary
      res.Number_before = documentBefore.Number
      res.Link_before = documentBefore.Link
      res.LinkType_before = documentBefore.LinkType
      res.Locked_before = documentBefore.Locked
      res.IdentityType_before = documentBefore.IdentityType
      res.IdentityValue_before = documentBefore.IdentityValue
      res.IdentityContactId_before = documentBefore.IdentityContactId
      res.IsRecycled_before = documentBefore.Deleted
      res.IsDiscarded_before = documentBefore.InDiscardingRecycleBin
      ' The earlier custom data passes True as the third argument, whereas the current side passes
      ' False; the two dictionaries are later compared by IsChangedCustomData.
      res.CustomData_before = GetDictionaryFromCustomDataXml(provider, documentBefore.CustomData, True)

      ' parties
      res.Parties_before = New List(Of Part)
      ' Built the same way as the current parties, so both lists hold Part objects made by the
      ' same converter before AreEqualParties sees them.
      Dim parties_b As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Part.Part) = documentBefore.Parts
      If parties_b IsNot Nothing Then
         For Each pterm As GartaNia.Fundamentals.Model.Part.Part In parties_b
            res.Parties_before.Add(Part.CreateJsonModelObject(pterm))
         Next
      End If

      Return res

   End Function

   ''' <summary>
   ''' Newtonsoft serializes every public property, so the output contains both the current and the
   ''' "_before" values, including the NodeType fields that are never compared.
   ''' </summary>
   Overrides Function SerializeToJson() As String
      Return JsonConvert.SerializeObject(Me)
   End Function

   ' reports whether the document differs from its 'before' state
   Overrides Function ApproveModel() As Boolean
      ' changed only becomes True in the single If below. Each comparison is a plain Boolean test
      ' against isTrue, and OrElse stops at the first difference, so the custom-data and parties
      ' helpers run only when every scalar pair matches. With VB's string operators, Nothing and
      ' "" compare equal, so a Title going from Nothing to "" is not reported as a change. Dates
      ' are compared by exact value.
      Dim changed = False
      Dim isTrue = True

      ' scalar variables, customData and parties
      If isTrue = (DocumentId <> DocumentId_before) _
         OrElse isTrue = (NodeId <> NodeId_before) _
         OrElse isTrue = (ParentId <> ParentId_before) _
         OrElse isTrue = (ParentType <> ParentType_before) _
         OrElse isTrue = (Type <> Type_before) _
         OrElse isTrue = (Title <> Title_before) _
         OrElse isTrue = (Status <> Status_before) _
         OrElse isTrue = (Extension <> Extension_before) _
         OrElse isTrue = (CategoryId <> CategoryId_before) _
         OrElse isTrue = (DocumentType <> DocumentType_before) _
         OrElse isTrue = (Description <> Description_before) _
         OrElse isTrue = (LatestVersion <> LatestVersion_before) _
         OrElse isTrue = (Published <> Published_before) _
         OrElse isTrue = (PublishedBy <> PublishedBy_before) _
         OrElse isTrue = (PublishedByDisplayName <> PublishedByDisplayName_before) _
         OrElse isTrue = (CaseId <> CaseId_before) _
         OrElse isTrue = (TemplateId <> TemplateId_before) _
         OrElse isTrue = (Summary <> Summary_before) _
         OrElse isTrue = (Number <> Number_before) _
         OrElse isTrue = (Link <> Link_before) _
         OrElse isTrue = (LinkType <> LinkType_before) _
         OrElse isTrue = (Locked <> Locked_before) _
         OrElse isTrue = (IdentityType <> IdentityType_before) _
         OrElse isTrue = (IdentityValue <> IdentityValue_before) _
         OrElse isTrue = (IdentityContactId <> IdentityContactId_before) _
         OrElse isTrue = (IsRecycled <> IsRecycled_before) _
         OrElse isTrue = (IsDiscarded <> IsDiscarded_before) _
         OrElse isTrue = IsChangedCustomData(CustomData, CustomData_before) _
         OrElse isTrue = IsChangedParties() Then changed = True

      ' True means at least one compared field, the custom data or the parties differ; False means
      ' the document is considered unchanged.
      Return changed

   End Function


   ''' <summary>
   ''' Negates Part.AreEqualParties on the two lists built by the factory, so the result is True
   ''' when they are not equal by that helper's rules.
   ''' </summary>
   Private Function IsChangedParties() As Boolean
      Return Not Part.AreEqualParties(Me.Parties, Me.Parties_before)
   End Function

End Class
