' Builds the JSON payload for a file node from the domain File, its parts and, optionally, a
' conversation entry. CreateJsonModelObject copies the scalar fields and turns the stored
' custom-data XML into a dictionary through the base class helper. It adds one Part per source
' part and, when a conversation is given, swaps the custom data for the conversation's fields.
' SerializeToJson writes every public property, so an unset conversation field still appears with
' its default value.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.ConversationV2
Imports Newtonsoft.Json

Public Class File
    Inherits GartaNiaJsonModelObject

    ''' <summary>
    ''' These -1 defaults only matter for instances built directly; CreateJsonModelObject overwrites
    ''' each of them from the source.
    ''' </summary>
    Public Property CaseId As Integer = -1
    Public Property NodeId As Integer
    ''' <summary>
    ''' CreateJsonModelObject never sets this, so every mapped object reports File, while ParentType
    ''' takes the source's own NodeType.
    ''' </summary>
    Public Property NodeType As NodeType = NodeType.File
    Public Property Title As String
    Public Property Number As String
    Public Property ParentId As Integer = -1
    Public Property ParentType As NodeType
    Public Property TypeId As Integer = -1
    Public Property Created As Date
    Public Property CreatedBy As Integer = -1
    Public Property CreatedByDisplayName As String
    Public Property LastEdited As Date
    Public Property LastEditedBy As Integer = -1
    Public Property LastEditedByDisplayName As String
    Public Property Description As String
    Public Property SynchronizeSource As SynchronizeSource
    Public Property SynchronizeIdentifier As String
    Public Property CustomData As Dictionary(Of String, Object)
    Public Property Status As Integer = -1
    Public Property DiscardingCode As Integer = -1
    Public Property Locked As Boolean
    Public Property IdentityType As Integer
    Public Property IdentityValue As String
    Public Property IdentityContactId As Integer
    Public Property IsDiscarded As Boolean
    Public Property Parties As List(Of Part)
    Public Property ConversationEntryId As String
    Public Property ConversationCreatedBy As Integer
    Public Property ConversationCreatedByName As String
    Public Property ConversatoinDateTime As Date
    Public Property ConversationText As String
    Public Overrides Property WebHookStarterUserId As Integer

    ''' <summary>
    ''' The provider is needed even when starterId is given, because IIf evaluates both branches and
    ''' custom data is loaded through it. Null sourceFile gives Nothing.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(ByVal provider As GartaNia.Fundamentals.Model.Provider, ByVal sourceFile As GartaNia.Fundamentals.Model.File, Optional ByVal conversationObject As Conversation = Nothing, Optional ByVal starterId As Integer = 0) As File
        If sourceFile Is Nothing Then
            Return Nothing
        End If

        Dim oFile = New File With {
            .CaseId = sourceFile.Id,
            .NodeId = sourceFile.Id,
            .Title = sourceFile.Title,
            .Number = sourceFile.Number,
            .ParentId = sourceFile.RefNodeId,
            .ParentType = sourceFile.NodeType,
            .Created = sourceFile.Created,
            .CreatedBy = sourceFile.CreatedById,
            .CreatedByDisplayName = sourceFile.CreatedBy_DisplayName,
            .LastEdited = sourceFile.LastEdited,
            .LastEditedBy = sourceFile.LastEditedById,
            .LastEditedByDisplayName = sourceFile.LastEditedBy_DisplayName,
            .Description = sourceFile.Description,
            .SynchronizeSource = sourceFile.SynchronizeSource,
            .SynchronizeIdentifier = sourceFile.SynchronizeIdentifier,
            .TypeId = sourceFile.TypeId,
            .Status = sourceFile.Status,
            .DiscardingCode = sourceFile.AutomaticDiscardingCodeId,
            .Locked = sourceFile.Locked,
            .IdentityType = sourceFile.IdentityType,
            .IdentityValue = sourceFile.IdentityValue,
            .IdentityContactId = sourceFile.IdentityContactId,
            .IsDiscarded = sourceFile.Discarded,
            .WebHookStarterUserId = CInt(IIf(starterId > 0, starterId, provider.UserId)),
            .CustomData = GetDictionaryFromCustomDataXml(provider, sourceFile.CustomData),
            .Parties = New List(Of Part)
        }

        ' Each source part maps one to one and in order; a missing collection leaves the list
        ' empty.
        Dim collection = sourceFile.Parts
        If collection IsNot Nothing Then
            For Each item In collection
                oFile.Parties.Add(Part.CreateJsonModelObject(item))
            Next
        End If

        ' A conversation payload drops the custom data entirely and carries the conversation's
        ' last editor and text in its place.
        If conversationObject IsNot Nothing Then
            oFile.CustomData = Nothing
            ' The conversation id is sent as a string.
            oFile.ConversationEntryId = CStr(conversationObject.ConversationId)
            oFile.ConversationCreatedBy = conversationObject.LastTouchedBy
            oFile.ConversationCreatedByName = conversationObject.LastEditedBy_DisplayName
            ' The local edit time is converted to UTC so the payload does not depend on the
            ' server's time zone.
            oFile.ConversatoinDateTime = conversationObject.LastEdited_LocalTime.ToUniversalTime()
            oFile.ConversationText = conversationObject.Body
        End If

        Return oFile
    End Function

    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function
End Class
