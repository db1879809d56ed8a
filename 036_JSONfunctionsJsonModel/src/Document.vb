' Turns a domain document read through a provider into a flat object that Newtonsoft.Json can
' serialize. Callers build it with CreateJsonModelObject and then call SerializeToJson. The
' factory copies scalar fields, renaming several of them. It converts custom data XML into a
' dictionary, converts each part into a Part model, and picks the webhook starter user id.
Imports GartaNia.Fundamentals
Imports Newtonsoft.Json

Public Class Document
    Inherits GartaNiaJsonModelObject

#Region "Properties"
    Public Property DocumentId As Integer
    Public Property NodeId As Integer
    ''' <summary>
    ''' The factory never assigns this, so every instance it builds reports Document.
    ''' </summary>
    Public Property NodeType As Enums.NodeType = Enums.NodeType.Document
    Public Property ParentId As Integer
    Public Property ParentType As Enums.NodeType
    ''' <summary>
    ''' The factory overwrites this default with the source document's type.
    ''' </summary>
    Public Property Type As Enums.DocumentType = Enums.DocumentType.Handwritten
    Public Property Title As String
    Public Property Status As Integer
    Public Property Extension As String
    Public Property CategoryId As Integer
    Public Property DocumentType As Enums.DocumentDirection
    Public Property Description As String
    Public Property LatestVersion As String
    Public Property Created As Date
    Public Property CreatedBy As Integer
    Public Property CreatedByDisplayName As String
    Public Property LastEdited As Date
    Public Property LastEditedBy As Integer
    Public Property LastEditedByDisplayName As String
    Public Property Published As Date
    Public Property PublishedBy As Integer
    Public Property PublishedByDisplayName As String
    Public Property CustomData As Dictionary(Of String, Object)
    Public Property CaseId As Integer
    Public Property TemplateId As Integer
    Public Property Summary As String
    Public Property Number As String
    Public Property Link As String = ""
    Public Property LinkType As Enums.LinkType
    Public Property Locked As Boolean
    Public Property IdentityType As Integer
    Public Property IdentityValue As String
    Public Property IdentityContactId As Integer
    Public Property IsRecycled As Boolean
    Public Property IsDiscarded As Boolean
    Public Property Parties As List(Of Part)
    Public Overrides Property WebHookStarterUserId As Integer
#End Region

#Region "Construction"
    ''' <summary>
    ''' Returns Nothing for a Nothing document. A starterId of zero or less means the provider's
    ''' current user is recorded as the webhook starter.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(provider As GartaNia.Fundamentals.Model.Provider, document As GartaNia.Fundamentals.Model.Document, Optional starterId As Integer = 0) As Document
        If document Is Nothing Then Return Nothing

        Dim result As New Document
        result.DocumentId = document.Id
        ' NodeId and DocumentId both take the source Id, so they always match.
        result.NodeId = document.Id
        result.ParentId = document.ParentId
        result.ParentType = document.ParentType
        result.Type = document.Type
        result.Title = document.Title
        result.Status = document.Status
        result.Extension = document.Extension
        ' The source's DocumentTypeId becomes CategoryId, and its DocumentDirection becomes the
        ' DocumentType property.
        result.CategoryId = document.DocumentTypeId
        result.DocumentType = document.DocumentDirection
        result.Description = document.Description
        ' The check ignores case, so "@MailRoom_NoVersion" also yields an empty string. Any other
        ' value is kept as its ToString text.
        result.LatestVersion = If(document.LatestVersion.ToString.ToLower = "@mailroom_noversion", "", document.LatestVersion.ToString)
        result.Created = document.Created
        result.CreatedBy = document.CreatedBy
        result.CreatedByDisplayName = document.CreatedBy_DisplayName
        result.LastEdited = document.LastEdited
        result.LastEditedBy = document.LastEditedBy
        result.LastEditedByDisplayName = document.LastEditedBy_DisplayName
        result.Published = document.Published
        result.PublishedBy = document.PublishedBy
        result.PublishedByDisplayName = document.PublishedBy_DisplayName
        ' The source FileId is exposed as CaseId.
        result.CaseId = document.FileId
        result.TemplateId = document.TemplateId
        result.Summary = document.Summary
        result.Number = document.Number
        result.Link = document.Link
        result.LinkType = document.LinkType
        result.Locked = document.Locked
        result.IdentityType = document.IdentityType
        result.IdentityValue = document.IdentityValue
        result.IdentityContactId = document.IdentityContactId
        ' The source Deleted flag is exposed as IsRecycled.
        result.IsRecycled = document.Deleted
        result.IsDiscarded = document.Discarded
        result.CustomData = GartaNiaJsonModelObject.GetDictionaryFromCustomDataXml(provider, document.CustomData, False)
        ' IIf evaluates both branches, so provider.UserId is read even when starterId wins, and
        ' CInt unboxes the Object result. For example, starterId 15 gives 15, and starterId 0
        ' gives provider.UserId.
        result.WebHookStarterUserId = CInt(IIf(starterId > 0, starterId, provider.UserId))
        ' Parties is created before the null check, so a document with no parts serializes an
        ' empty array rather than null.
        result.Parties = New List(Of Part)

        If document.Parts IsNot Nothing Then
            For Each docPart As GartaNia.Fundamentals.Model.Part.Part In document.Parts
                ' Parts are converted one by one in source order.
                result.Parties.Add(Part.CreateJsonModelObject(docPart))
            Next
        End If

        Return result
    End Function
#End Region

#Region "Public methods"

    ''' <summary>
    ''' Uses default serializer settings, so JSON names match the property names declared here.
    ''' </summary>
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function
#End Region
End Class
