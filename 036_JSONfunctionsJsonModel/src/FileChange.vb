' Builds a JSON-ready snapshot of a file node as it is now and as it was before a change, and
' decides whether the two differ. The current state goes into plain-named properties and the
' earlier state into the matching _before properties. CreateJsonModelObject fills both halves from
' two model files, converting custom data through GetDictionaryFromCustomDataXml and parts through
' Part.CreateJsonModelObject. ApproveModel then compares selected pairs, using
' Part.AreEqualParties for the party lists. SerializeToJson writes the whole object, both halves
' included, with Json.NET.
Imports GartaNia.Fundamentals
Imports GartaNia.Fundamentals.Model
Imports GartaNia.Fundamentals.Model.Part
Imports Newtonsoft.Json
Public Class FileChange
    Inherits GartaNiaJsonModelObject
#Region "properties"
    ''' <summary>
    ''' Properties initialised to -1 keep that value only when the object is built some other way,
    ''' such as deserializing JSON that omits them, because CreateJsonModelObject assigns every one
    ''' of them.
    ''' </summary>
    Public Property CaseId As Integer = -1
    Public Property NodeId As Integer
    Public Property NodeType As Enums.NodeType = Enums.NodeType.File
    Public Property Title As String
    Public Property Number As String
    Public Property ParentId As Integer = -1
    Public Property ParentType As Enums.NodeType
    Public Property TypeId As Integer = -1
    Public Property Created As Date
    Public Property CreatedBy As Integer = -1
    Public Property CreatedByDisplayName As String
    Public Property LastEdited As Date
    Public Property LastEditedBy As Integer = -1
    Public Property LastEditedByDisplayName As String
    Public Property Description As String
    Public Property SynchronizeSource As Enums.SynchronizeSource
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
    ''' <summary>
    ''' Overridden without JsonIgnore, so unlike Part and General the starter user id is written to
    ''' the JSON.
    ''' </summary>
    Public Overrides Property WebHookStarterUserId As Integer
    ''' <summary>
    ''' Each _before property mirrors the current-state property with the same base name and is
    ''' filled from the fileBefore argument.
    ''' </summary>
    Public Property CaseId_before As Integer = -1
    Public Property NodeId_before As Integer
    Public Property NodeType_before As Enums.NodeType = Enums.NodeType.File
    Public Property Title_before As String
    Public Property Number_before As String
    Public Property ParentId_before As Integer = -1
    Public Property ParentType_before As Enums.NodeType
    Public Property TypeId_before As Integer = -1
    Public Property Created_before As Date
    Public Property CreatedBy_before As Integer = -1
    Public Property CreatedByDisplayName_before As String
    Public Property LastEdited_before As Date
    Public Property LastEditedBy_before As Integer = -1
    Public Property LastEditedByDisplayName_before As String
    Public Property Description_before As String
    Public Property SynchronizeSource_before As Enums.SynchronizeSource
    Public Property SynchronizeIdentifier_before As String
    Public Property CustomData_before As Dictionary(Of String, Object)
    Public Property Status_before As Integer = -1
    Public Property DiscardingCode_before As Integer = -1
    Public Property Locked_before As Boolean
    Public Property IdentityType_before As Integer
    Public Property IdentityValue_before As String
    Public Property IdentityContactId_before As Integer
    Public Property IsDiscarded_before As Boolean
    Public Property Parties_before As List(Of Part)
#End Region
    ''' <summary>
    ''' Returns Nothing unless both files are given, so callers get either a complete before/after
    ''' pair or no object at all. A starterId of 0 or less records the provider's current user as
    ''' the starter.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(provider As Provider, file As GartaNia.Fundamentals.Model.File, fileBefore As GartaNia.Fundamentals.Model.File, Optional starterId As Integer = 0) As FileChange
        If file Is Nothing OrElse fileBefore Is Nothing Then Return Nothing
        ' CaseId and NodeId both take the file's Id, and NodeType is not assigned, so it keeps its
        ' File default. IIf evaluates both of its arguments, so provider.UserId is read even when
        ' starterId is used.
        Dim fileChangeModel As New FileChange() With {
                .CaseId = file.Id,
                .NodeId = file.Id,
                .Title = file.Title,
                .Number = file.Number,
                .ParentId = file.RefNodeId,
                .ParentType = file.NodeType,
                .Created = file.Created,
                .CreatedBy = file.CreatedById,
                .CreatedByDisplayName = file.CreatedBy_DisplayName,
                .LastEdited = file.LastEdited,
                .LastEditedBy = file.LastEditedById,
                .LastEditedByDisplayName = file.LastEditedBy_DisplayName,
                .Description = file.Description,
                .SynchronizeSource = file.SynchronizeSource,
                .SynchronizeIdentifier = file.SynchronizeIdentifier,
                .TypeId = file.TypeId,
                .Status = file.Status,
                .DiscardingCode = file.AutomaticDiscardingCodeId,
                .Locked = file.Locked,
                .IdentityType = file.IdentityType,
                .IdentityValue = file.IdentityValue,
                .IdentityContactId = file.IdentityContactId,
                .IsDiscarded = file.Discarded,
                .CustomData = GetDictionaryFromCustomDataXml(provider, file.CustomData, False),
                .WebHookStarterUserId = CInt(IIf(starterId > 0, starterId, provider.UserId)),
                .Parties = New List(Of Part)
                }
        ' Parties already starts as an empty list, so a file without parts yields an empty list
        ' rather than Nothing, and AreEqualParties can read Count safely.
        Dim fileParts = file.Parts
        If (fileParts IsNot Nothing) Then
            For Each p As Model.Part.Part In fileParts
                fileChangeModel.Parties.Add(Part.CreateJsonModelObject(p))
            Next
        End If
        ' The before half repeats the mapping used in the initializer above. A field added to one
        ' half needs the same mapping in the other, or ApproveModel will compare it against a
        ' default value.
        fileChangeModel.CaseId_before = fileBefore.Id
        fileChangeModel.NodeId_before = fileBefore.Id
        fileChangeModel.Title_before = fileBefore.Title
        fileChangeModel.Number_before = fileBefore.Number
        fileChangeModel.ParentId_before = fileBefore.RefNodeId
        fileChangeModel.ParentType_before = fileBefore.NodeType
        fileChangeModel.Created_before = fileBefore.Created
        fileChangeModel.CreatedBy_before = fileBefore.CreatedById
        fileChangeModel.CreatedByDisplayName_before = fileBefore.CreatedBy_DisplayName
        fileChangeModel.LastEdited_before = fileBefore.LastEdited
        fileChangeModel.LastEditedBy_before = fileBefore.LastEditedById
        fileChangeModel.LastEditedByDisplayName_before = fileBefore.LastEditedBy_DisplayName
        fileChangeModel.Description_before = fileBefore.Description
        fileChangeModel.SynchronizeSource_before = fileBefore.SynchronizeSource
        fileChangeModel.SynchronizeIdentifier_before = fileBefore.SynchronizeIdentifier
        fileChangeModel.TypeId_before = fileBefore.TypeId
        fileChangeModel.Status_before = fileBefore.Status
        fileChangeModel.DiscardingCode_before = fileBefore.AutomaticDiscardingCodeId
        fileChangeModel.Locked_before = fileBefore.Locked
        fileChangeModel.IdentityType_before = fileBefore.IdentityType
        fileChangeModel.IdentityValue_before = fileBefore.IdentityValue
        fileChangeModel.IdentityContactId_before = fileBefore.IdentityContactId
        fileChangeModel.IsDiscarded_before = fileBefore.Discarded
        ' The conversion flag is True here and False for the current custom data.
        fileChangeModel.CustomData_before = GetDictionaryFromCustomDataXml(provider, fileBefore.CustomData, True)
        ' Created even when fileBefore has no parts, for the same reason as Parties above.
        fileChangeModel.Parties_before = New List(Of Part)
        Dim fileBeforeParts = fileBefore.Parts
        If (fileBeforeParts IsNot Nothing) Then
            For Each p As Model.Part.Part In fileBeforeParts
                fileChangeModel.Parties_before.Add(Part.CreateJsonModelObject(p))
            Next
        End If
        Return fileChangeModel
    End Function
    ''' <summary>
    ''' The single JSON object carries both halves, including the custom data dictionaries and both
    ''' party lists.
    ''' </summary>
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function
    ''' <summary>
    ''' Returns True when at least one compared pair differs. notChanged stays True, so each term
    ''' True = Not (a = b) is True exactly when a and b differ. For example, Status 2 against
    ''' Status_before 1 gives True = Not False, which is True. OrElse stops at the first difference,
    ''' so the custom data and party checks run only when every earlier pair matches.
    ''' </summary>
    Public Overrides Function ApproveModel() As Boolean
        Dim changed As Boolean = False
        Dim notChanged As Boolean = True
        ' NodeId, NodeType, SynchronizeIdentifier, the created and edited dates, their user ids
        ' and the display names are not compared, so a change limited to them returns False.
        ' String pairs use VB's = operator, which treats Nothing and an empty string as equal.
        If (notChanged = Not (CaseId = CaseId_before) OrElse
            notChanged = Not (Title = Title_before) OrElse
            notChanged = Not (Number = Number_before) OrElse
            notChanged = Not (ParentId = ParentId_before) OrElse
            notChanged = Not (ParentType = ParentType_before) OrElse
            notChanged = Not (Description = Description_before) OrElse
            notChanged = Not (SynchronizeSource = SynchronizeSource_before) OrElse
            notChanged = Not (TypeId = TypeId_before) OrElse
            notChanged = Not (Status = Status_before) OrElse
            notChanged = Not (DiscardingCode = DiscardingCode_before) OrElse
            notChanged = Not (Locked = Locked_before) OrElse
            notChanged = Not (IdentityType = IdentityType_before) OrElse
            notChanged = Not (IdentityValue = IdentityValue_before) OrElse
            notChanged = Not (IdentityContactId = IdentityContactId_before) OrElse
            notChanged = Not (IsDiscarded = IsDiscarded_before) OrElse
            notChanged = IsChangedCustomData(CustomData, CustomData_before) OrElse
            notChanged = IsChangedParties()) Then
            changed = True
        End If
        Return changed
    End Function
    ''' <summary>
    ''' Returns False when the lists have the same count and every current party has an equal in the
    ''' before list.
    ''' </summary>
    Private Function IsChangedParties() As Boolean
        Return Not Part.AreEqualParties(Parties, Parties_before)
    End Function
End Class
