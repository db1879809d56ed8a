' Reads and writes the links between signing envelopes and their documents through SQL Server
' stored procedures, as the database-backed envelope-document provider. Save and Delete each open
' their own connection, run one procedure and close the connection in Finally. LoadByEnvelopeId
' gets a reader from LoadByEnvelope_DR, wraps it in the nested LoadByEnvelope class that resolves
' column ordinals, and maps each row through FillProperties. The list is then sorted by Sort and,
' on request, given Document objects built from the document columns already read for each row.
Imports Microsoft.Data.SqlClient
Imports System.Data

Namespace Model.Providers.Database.Signing

  ''' <summary>
  ''' Database implementation of the envelope-document provider; all access goes through
  ''' DatabaseProvider for the connection string, user id and current user.
  ''' </summary>
  Public Class EnvelopeDocument
    Inherits Model.Providers.Signing.EnvelopeDocument

#Region " Constructors "

    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Casts the base Provider to the database Provider type to reach ConnectionString, UserId and
    ''' CurrentUser; CType throws InvalidCastException if the instance was built with a different
    ''' provider type.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider As Provider
      Get
        Return CType(Provider, Provider)
      End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Persists one envelope-document link by passing both internal ids, the document GUID and the
    ''' sort position to EnvelopeDocument_Save. Any failure is rethrown as a plain Exception with
    ''' the same message and the original as InnerException.
    ''' </summary>
    Public Overrides Sub Save(envelopeDocument As Model.Signing.EnvelopeDocument)

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("EnvelopeDocument_Save", db)

      Try

        With sp.Parameters
          .Add("@InternalEnvelopeId", SqlDbType.Int).Value = envelopeDocument.InternalEnvelopeId
          .Add("@InternalDocumentId", SqlDbType.Int).Value = envelopeDocument.InternalDocumentId
          .Add("@DocumentId", SqlDbType.UniqueIdentifier).Value = envelopeDocument.EnvelopeDocumentId
          .Add("@Sort", SqlDbType.Int).Value = envelopeDocument.Sort
        End With

        sp.CommandType = CommandType.StoredProcedure

        ' The connection is opened only after all parameters are set, and the Finally block closes
        ' it whether or not ExecuteNonQuery succeeds.
        db.Open()
        sp.ExecuteNonQuery()

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If db IsNot Nothing Then
          db.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Removes the link identified by the envelope and document internal ids through
    ''' EnvelopeDocument_Delete, with the same connection handling and exception wrapping as Save.
    ''' </summary>
    Public Overrides Sub Delete(internalEnvelopeId As Integer, internalDocumentId As Integer)

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("EnvelopeDocument_Delete", db)

      Try

        With sp.Parameters
          .Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId
          .Add("@InternalDocumentId", SqlDbType.Int).Value = internalDocumentId
        End With

        sp.CommandType = CommandType.StoredProcedure

        db.Open()
        sp.ExecuteNonQuery()

      Catch ex As Exception
        Throw New Exception(ex.Message, ex)
      Finally
        If db IsNot Nothing Then
          db.Close()
        End If
      End Try

    End Sub

    ''' <summary>
    ''' Returns the documents of one envelope ordered by Sort ascending; an envelope with no rows
    ''' yields an empty list, not Nothing. When loadDocuments is True, items with a positive
    ''' InternalDocumentId and no attached document get one built from the row's document columns.
    ''' </summary>
    Public Overrides Function LoadByEnvelopeId(internalEnvelopeId As Integer, loadDocuments As Boolean) As GartaNiaObjectList(Of Model.Signing.EnvelopeDocument)

      Dim result As New GartaNiaObjectList(Of Model.Signing.EnvelopeDocument)
      Dim dr As LoadByEnvelope = Nothing

      Try
        ' The reader was opened with CommandBehavior.CloseConnection, so its connection goes when
        ' the reader is closed; the Finally below calls dr.Close so this also happens when mapping
        ' a row throws mid-loop.
        dr = New LoadByEnvelope(LoadByEnvelope_DR(internalEnvelopeId))
        While dr.Read
          Dim o As Model.Signing.EnvelopeDocument = Model.Signing.EnvelopeDocument.Create(DatabaseProvider)
          FillProperties(o, dr)
          result.Add(o)
        End While
      Finally
        If dr IsNot Nothing Then
          dr.Close()
        End If
      End Try

      ' Sorting happens in memory on the property named Sort, so the result order does not depend
      ' on the row order of the procedure; rows with Sort 3, 1, 2 come back as 1, 2, 3.
      result.Sort("Sort", System.ComponentModel.ListSortDirection.Ascending)

      If loadDocuments AndAlso result.Count > 0 Then
        For Each o As Model.Signing.EnvelopeDocument In result
          ' Items with InternalDocumentId 0 or less, or with a document already attached, are
          ' skipped, so an existing document object is never replaced.
          If o IsNot Nothing AndAlso o.InternalDocumentId > 0 AndAlso o.Document(False) Is Nothing Then
            ' The document gets only the summary fields carried on the envelope-document row: id,
            ' title, extension, type, last-edit date and editor name; its other fields keep
            ' whatever Create gives them.
            Dim documentItem As Model.Document = Model.Document.Create(DatabaseProvider)
            documentItem.Id = o.InternalDocumentId
            documentItem.Title = o.DocumentTitle
            documentItem.Extension = o.DocumentExtension
            documentItem.Type = o.DocumentType
            documentItem.LastEdited = o.DocumentLastEdited
            documentItem.LastEditedBy_Name = o.DocumentLastEditedByName
            If documentItem IsNot Nothing Then
              o.Document(False) = documentItem
            End If
          End If
        Next
      End If

      Return result

    End Function

    ''' <summary>
    ''' Copies the current reader row into the model object, so it must only be called after dr.Read
    ''' returned True.
    ''' </summary>
    Private Sub FillProperties(objectData As Model.Signing.EnvelopeDocument, dr As LoadByEnvelope)

      objectData.InternalEnvelopeId = dr.InternalEnvelopeID
      objectData.InternalDocumentId = dr.InternalDocumentId
      ' DocumentId arrives as text and is parsed here; a NULL column becomes an empty string in
      ' the wrapper, which New Guid rejects with a FormatException that ends the whole load.
      objectData.EnvelopeDocumentId = New Guid(dr.DocumentId)
      objectData.Sort = dr.Sort

      objectData.DocumentTitle = dr.DocumentTitle
      objectData.DocumentExtension = dr.DocumentExtension
      ' The integer is cast to the enum with no range check, so an unknown number is kept as an
      ' undefined DocumentType value.
      objectData.DocumentType = CType(dr.DocumentType, GartaNia.Fundamentals.Enums.DocumentType)
      objectData.DocumentLastEdited = dr.DocumentLastEdited

      Dim lastEditedBy As GartaNia.Fundamentals.Model.Users.UserInformation = Nothing
      ' When DocumentLastEditedBy is a positive user id, UserInformation.LoadById supplies the
      ' display name (it also receives the row's stored name); for an id of 0 or less, or when no
      ' user comes back, the stored name is used as is.
      If dr.DocumentLastEditedBy > 0 Then
        lastEditedBy = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.DocumentLastEditedBy, dr.DocumentLastEditedByName)
      End If
      If lastEditedBy IsNot Nothing Then
        objectData.DocumentLastEditedByName = lastEditedBy.DisplayName
      Else
        objectData.DocumentLastEditedByName = dr.DocumentLastEditedByName
      End If

      objectData.DocumentVersionMajorVersion = dr.DocumentVersionMajorVersion
      objectData.DocumentVersionMinorVersion = dr.DocumentVersionMinorVersion
      objectData.HasPermissionDocumentView = dr.HasPermissionDocumentView

      Dim oUTreePath As String = dr.OUTreePath
      If Not String.IsNullOrEmpty(oUTreePath) Then
        objectData.OUTreePath = oUTreePath
        ' Language 1 is the fallback when there is no database provider, no current user, or a
        ' language of 0 or less.
        Dim currentLanguageId As Integer = 1
        If DatabaseProvider IsNot Nothing AndAlso DatabaseProvider.CurrentUser IsNot Nothing AndAlso DatabaseProvider.CurrentUser.Language > 0 Then
          currentLanguageId = DatabaseProvider.CurrentUser.Language
        End If
        ' Only the @General_GeneralArchive token is localized: GetLabelIfIsLabel looks up that
        ' label in the chosen language and every occurrence of the token in the path is replaced;
        ' a user with Language 0 gets the language 1 text.
        objectData.OUTreePath = objectData.OUTreePath.Replace("@General_GeneralArchive", Label.GetLabelIfIsLabel("@General_GeneralArchive", currentLanguageId))
      Else
        ' A NULL or empty path is stored as String.Empty, so OUTreePath is never Nothing after
        ' mapping.
        objectData.OUTreePath = String.Empty
      End If

      objectData.DocumentLocked = dr.Locked
      objectData.DocumentStatusId = dr.DocumentStatusId
      ' Cast to SigningType without a range check, like DocumentType above.
      objectData.CertifiedBySigning = CType(dr.CertifiedBySigning, SigningEnums.SigningType)

    End Sub

    ''' <summary>
    ''' Opens a connection and returns a reader over EnvelopeDocument_LoadByEnvelopeId, sending the
    ''' provider's UserId alongside the envelope id; the caller owns the reader and must close it.
    ''' </summary>
    Private Function LoadByEnvelope_DR(internalEnvelopeId As Integer) As SqlDataReader

      Dim db As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim sp As New SqlCommand("EnvelopeDocument_LoadByEnvelopeId", db)

      sp.Parameters.Add("@InternalEnvelopeId", SqlDbType.Int).Value = internalEnvelopeId
      sp.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      sp.CommandType = CommandType.StoredProcedure

      db.Open()
      Try
        ' CloseConnection ties the connection's lifetime to the reader; if ExecuteReader throws
        ' there is no reader to close, so the Catch closes the connection itself and rethrows the
        ' original exception unchanged.
        Return sp.ExecuteReader(CommandBehavior.CloseConnection)
      Catch
        db.Close()
        Throw
      End Try

    End Function

#End Region

#Region "Steored procedure wrappers"

    ''' <summary>
    ''' Typed view over the reader: the overridden GetOrdinal resolves each column's position by
    ''' name, and each property reads the current row at that position through the
    ''' StoredProcedureWrapperBase helpers.
    ''' </summary>
    Private Class LoadByEnvelope
      Inherits Provider.StoredProcedureWrapperBase

      ''' <summary>
      ''' Each of these fields holds a column ordinal, a position in the result set, not a column
      ''' value.
      ''' </summary>
      Private _InternalEnvelopeID As Integer
      Private _InternalDocumentId As Integer
      Private _DocumentId As Integer
      Private _Sort As Integer

      Private _DocumentTitle As Integer
      Private _DocumentExtension As Integer
      Private _DocumentType As Integer
      Private _DocumentLastEdited As Integer
      Private _DocumentLastEditedBy As Integer
      Private _DocumentLastEditedByName As Integer
      Private _DocumentVersionMajorVersion As Integer
      Private _DocumentVersionMinorVersion As Integer
      Private _OUTreePath As Integer
      Private _HasPermissionDocumentView As Integer
      Private _Locked As Integer
      Private _DocumentStatusId As Integer
      Private _CertifiedBySigning As Integer

      Public Sub New(dataReader As SqlDataReader)
        MyBase.New(dataReader)
      End Sub

      ''' <summary>
      ''' A name missing from the result set makes SqlDataReader.GetOrdinal throw
      ''' IndexOutOfRangeException, so the procedure has to return all seventeen of these columns.
      ''' </summary>
      Protected Overrides Sub GetOrdinal()
        _InternalEnvelopeID = SQLDataReader.GetOrdinal("InternalEnvelopeID")
        _InternalDocumentId = SQLDataReader.GetOrdinal("InternalDocumentId")
        _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
        _Sort = SQLDataReader.GetOrdinal("Sort")
        _DocumentTitle = SQLDataReader.GetOrdinal("DocumentTitle")
        _DocumentExtension = SQLDataReader.GetOrdinal("DocumentExtension")
        _DocumentType = SQLDataReader.GetOrdinal("DocumentType")
        _DocumentLastEdited = SQLDataReader.GetOrdinal("DocumentLastEdited")
        _DocumentLastEditedBy = SQLDataReader.GetOrdinal("DocumentLastEditedBy")
        _DocumentLastEditedByName = SQLDataReader.GetOrdinal("DocumentLastEditedByName")
        _DocumentVersionMajorVersion = SQLDataReader.GetOrdinal("DocumentVersionMajorVersion")
        _DocumentVersionMinorVersion = SQLDataReader.GetOrdinal("DocumentVersionMinorVersion")
        _OUTreePath = SQLDataReader.GetOrdinal("OUTreePath")
        _HasPermissionDocumentView = SQLDataReader.GetOrdinal("HasPermissionDocumentView")
        _Locked = SQLDataReader.GetOrdinal("Locked")
        _DocumentStatusId = SQLDataReader.GetOrdinal("DocumentStatusId")
        _CertifiedBySigning = SQLDataReader.GetOrdinal("CertifiedBySigning")

      End Sub

      Public ReadOnly Property InternalEnvelopeID As Integer
        Get
          Return GetInteger(_InternalEnvelopeID)
        End Get
      End Property

      Public ReadOnly Property InternalDocumentId As Integer
        Get
          Return GetInteger(_InternalDocumentId)
        End Get
      End Property

      ''' <summary>
      ''' Read through the indexer and ToString rather than a typed getter, so a uniqueidentifier
      ''' comes out in its string form and a NULL comes out as an empty string.
      ''' </summary>
      Public ReadOnly Property DocumentId As String
        Get
          Return SQLDataReader(_DocumentId).ToString
        End Get
      End Property

      Public ReadOnly Property Sort As Integer
        Get
          Return GetInteger(_Sort)
        End Get
      End Property

      Public ReadOnly Property DocumentTitle() As String
        Get
          Return GetString(_DocumentTitle)
        End Get
      End Property

      Public ReadOnly Property DocumentExtension() As String
        Get
          Return GetString(_DocumentExtension)
        End Get
      End Property

      Public ReadOnly Property DocumentType() As Integer
        Get
          Dim value As Integer
          value = GetInteger(_DocumentType)
          Return value
        End Get
      End Property

      Public ReadOnly Property DocumentLastEdited() As Date
        Get
          Return GetDateTime(_DocumentLastEdited)
        End Get
      End Property

      Public ReadOnly Property DocumentLastEditedBy() As Integer
        Get
          Return GetInteger(_DocumentLastEditedBy)
        End Get
      End Property

      Public ReadOnly Property DocumentLastEditedByName() As String
        Get
          Return GetString(_DocumentLastEditedByName)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionMajorVersion() As Integer
        Get
          Return GetInteger(_DocumentVersionMajorVersion)
        End Get
      End Property

      Public ReadOnly Property DocumentVersionMinorVersion() As Integer
        Get
          Return GetInteger(_DocumentVersionMinorVersion)
        End Get
      End Property

      Public ReadOnly Property OUTreePath() As String
        Get
          Return GetString(_OUTreePath)
        End Get
      End Property

      Public ReadOnly Property HasPermissionDocumentView() As Boolean
        Get
          Return GetBoolean(_HasPermissionDocumentView)
        End Get
      End Property

      Public ReadOnly Property Locked() As Boolean
        Get
          Return GetBoolean(_Locked)
        End Get
      End Property

      Public ReadOnly Property DocumentStatusId() As Integer
        Get
          Return GetInteger(_DocumentStatusId)
        End Get
      End Property

      Public ReadOnly Property CertifiedBySigning() As Integer
        Get
          Return GetInteger(_CertifiedBySigning)
        End Get
      End Property

    End Class

#End Region

  End Class

End Namespace
