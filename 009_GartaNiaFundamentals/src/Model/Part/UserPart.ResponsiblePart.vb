' Builds a UserPart that links a record, given by objectId and objectTableId, to a user as its
' responsible party. The part's display name comes from the user's name, and its field from the
' form's responsible field. Nothing is returned instead of a part when either the user or that
' field cannot be loaded.
Option Explicit On
Option Strict On


Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary


Namespace Model.Part

  Partial Public Class UserPart
#Region "Static"

    Public Shared Function CreateResponsiblePart(ByVal provider As Provider, objectId As Integer, objectTableId As Enums.TableId, userId As Integer) As UserPart
      If provider Is Nothing Then Throw New ArgumentNullException("provider")

      Dim user As Model.Users.User = Model.Users.User.LoadById(provider, userId, False, False)
      If user Is Nothing Then Return Nothing

      Dim responsibleField As Model.MetaForms.Field = Model.MetaForms.Field.ResponsibleFormField(provider)

      If responsibleField Is Nothing Then Return Nothing

      Dim part As UserPart = UserPart.Create(provider)
      ' RecordId and TableId point at the owning record, while PartTableId and PartRecordId point
      ' at the user row. For example, objectId 42 with userId 7 gives RecordId 42, PartTableId
      ' Users and PartRecordId 7.
      part.RecordId = objectId
      part.TableId = objectTableId
      part.PartTableId = Enums.TableId.Users
      part.PartRecordId = userId
      part.DisplayName = user.UserName
      part.FieldName = responsibleField.Name
      part.FormFieldId = responsibleField.FieldId

      Return part
    End Function

#End Region

  End Class

End Namespace
