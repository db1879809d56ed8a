' Turns a stored document version into a flat object that Newtonsoft.Json writes out by its public
' properties. CreateJsonModelObject copies the source fields, works out VersionType from the minor
' number and Extension from the file path, and sets the webhook starter to the version's creator.
' SerializeToJson then writes the whole object.
Imports GartaNia.Fundamentals.Enums.Designer
Imports Newtonsoft.Json

Public Class DocumentVersion
    Inherits GartaNiaJsonModelObject


    Public Property DocumentId As Integer
    Public Property VersionId As Integer
    Public Property VersionType As VersionTypeEnum
    Public Property Comment As String
    Public Property Extension As String
    Public Property MajorVersion As Integer
    Public Property MinorVersion As Integer
    Public Property Current As Boolean
    Public Property CurrentDraft As Boolean
    Public Property Created As Date
    Public Property CreatedBy As Integer
    Public Property CreatedByDisplayName As String
    Public Property FileSize As Long
    ''' <summary>
    ''' The base class requires this property; here it always holds the creator's user id, the same
    ''' value as CreatedBy.
    ''' </summary>
    Public Overrides Property WebHookStarterUserId As Integer

    ''' <summary>
    ''' Null input gives Nothing instead of an empty object, so callers must check the result before
    ''' serializing.
    ''' </summary>
    Public Shared Function CreateJsonModelObject(ByVal sourceVersion As GartaNia.Fundamentals.Model.DocumentVersion) As DocumentVersion
        If sourceVersion Is Nothing Then
            Return Nothing
        End If

        ' Any MinorVersion above zero gives Draft: 2.0 is Published, 2.1 is Draft. Extension keeps
        ' the leading dot, such as ".docx", and is empty when the path has none.
        Return New DocumentVersion With {
            .DocumentId = sourceVersion.DocumentId,
            .VersionId = sourceVersion.Id,
            .VersionType = If(sourceVersion.MinorVersion > 0, VersionTypeEnum.Draft, VersionTypeEnum.Published),
            .Comment = sourceVersion.Description,
            .Extension = IO.Path.GetExtension(sourceVersion.Path),
            .MajorVersion = sourceVersion.MajorVersion,
            .MinorVersion = sourceVersion.MinorVersion,
            .Current = sourceVersion.Active,
            .CurrentDraft = sourceVersion.ActiveDraft,
            .Created = sourceVersion.Created,
            .CreatedBy = sourceVersion.CreatedBy.UserId,
            .CreatedByDisplayName = sourceVersion.CreatedBy_DisplayName,
            .FileSize = sourceVersion.FileSize,
            .WebHookStarterUserId = sourceVersion.CreatedBy.UserId
        }
    End Function

    ''' <summary>
    ''' Every public property is written, including WebHookStarterUserId, under its property name.
    ''' </summary>
    Public Overrides Function SerializeToJson() As String
        Return JsonConvert.SerializeObject(Me)
    End Function

End Class
