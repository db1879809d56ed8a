' Backs the document model with SQL Server. Each working member builds its own SqlConnection from
' the database provider's connection string, calls one stored procedure, and closes the connection
' in a Finally block. The recycle-bin members reset their ByRef output lists, fill them from one
' or two result sets, and report success as a Boolean. The permission lookup and the restore let
' exceptions reach the caller instead. The license, the document-version limit and the task runner
' user name are fetched lazily and kept in private fields, and the limit reads the license, so
' resolving the limit also resolves the license.
Imports GartaNia.Fundamentals.Model.License
Imports GartaNia.Fundamentals.Model.PerfomanceTest
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database
  Partial Public Class Document
    Inherits Providers.Document


    ''' <summary>
    ''' Cache for the License property; stays Nothing until the first successful lookup.
    ''' </summary>
    Private _License As GartaNia.Fundamentals.Model.License.License
    ''' <summary>
    ''' -1 marks "no limit decided yet" and is also the value returned when no limit applies, so the
    ''' check in LimitOfCountDocumentVersions runs again on every read until a limit is set.
    ''' </summary>
    Private _LimitOfCountDocumentVersions As Integer = -1

    ''' <summary>
    ''' Cache for GartaniaTaskRunnerUserName; the empty string means "not loaded yet".
    ''' </summary>
    Private _GartaniaTaskrunnerUserName As String = String.Empty

    ''' <summary>
    ''' Only passes the provider to the base class; all database access later goes through it via
    ''' DatabaseProvider.
    ''' </summary>
    Public Sub New(provider As Provider)
      MyBase.New(provider)
    End Sub

    Private ReadOnly Property DatabaseProvider As Provider
      Get
        ' DirectCast throws InvalidCastException if the base Provider is not a Database.Provider,
        ' so this class works only with that provider type.
        Return DirectCast(Provider, Database.Provider)
      End Get
    End Property

    Private ReadOnly Property License As GartaNia.Fundamentals.Model.License.License
      Get
        ' When GetLicense returns Nothing, the field stays Nothing and the lookup runs again on
        ' the next access.
        If _License Is Nothing Then
          _License = GartaNia.Fundamentals.Model.License.License.GetLicense(DatabaseProvider, GartaNia.Fundamentals.Model.License.License.TypeCorrectLicenseKey.Unknown, String.Empty)
          ' The SQL Server details are attached to the license only if it lacks them, so a license
          ' that already carries them is not overwritten.
          If _License IsNot Nothing AndAlso _License.SQLServerSystemInfo Is Nothing Then
            _License.SQLServerSystemInfo = GartaNia.Fundamentals.Model.PerfomanceTest.SQLServerSystemInfo.GetCurrentServerInfo(DatabaseProvider)
          End If
        End If
        Return _License
      End Get
    End Property


    Private ReadOnly Property LimitOfCountDocumentVersions As Integer
      Get
        ' The limit is set once, to 500000, when NeedLimitationForSQLExpress reports that the
        ' license needs it. Otherwise the field stays -1, and a later read asks again with the
        ' same cached license.
        If _LimitOfCountDocumentVersions = -1 AndAlso SQLServerSystemInfo.NeedLimitationForSQLExpress(License) Then
          _LimitOfCountDocumentVersions = 500000
        End If
        Return _LimitOfCountDocumentVersions
      End Get
    End Property

    Public ReadOnly Property GartaniaTaskRunnerUserName As String
      Get
        ' Only a non-empty name is cached. If the user information yields Nothing or "", the next
        ' read fetches it again, and the property may return that empty value.
        If String.IsNullOrEmpty(_GartaniaTaskrunnerUserName) Then
          ' The cast requires the provider's UserInformation to be this namespace's
          ' UserInformation type; any other type throws InvalidCastException.
          _GartaniaTaskrunnerUserName = DirectCast(DatabaseProvider.UserInformation, UserInformation).GartaniaTaskRunnerUserName
        End If
        Return _GartaniaTaskrunnerUserName
      End Get
    End Property

    Public Overrides Function CreateLinkToDocument(documentId As Integer) As String
      Throw New NotImplementedException
    End Function

    Public Overrides Function GetDocumentServiceUrl() As String
      Throw New NotImplementedException
    End Function

    Public Overrides Function CreateLinkToDNO(documentId As Integer, action As Fundamentals.Enums.TypeDNOShortcutAction, Optional shortcutId As Integer = 0) As String
      Throw New NotImplementedException
    End Function

    Public Overrides Function CreateLinkToDNO(documentId As Integer, documentVersionId As Integer) As String
      Throw New NotImplementedException
    End Function
    Public Overrides Function PublishByUser(documentId As Integer, userId As Integer, logActionId As Fundamentals.Enums.DocumentVersionLogAction) As Integer
      Throw New NotImplementedException("Please use instead PublishByUser function CheckIn")
    End Function

    Public Overrides Function GetDocumentContent(documentId As Integer) As Byte()
      Throw New NotImplementedException()
    End Function

    Public Overrides Function GetDocumentImage(ImageName As String) As Byte()
      Throw New NotImplementedException()
    End Function

    Public Overrides Function ShowDraftVersion(documentId As Integer, updateRecentlyUsed As Boolean) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function ShowActiveVersion(documentId As Integer, updateRecentlyUsed As Boolean, pathType As Fundamentals.Model.Document.PathType) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Sub CopyActiveVersion(documentId As Integer, destinationPath As String)
      Throw New NotImplementedException()
    End Sub

    Public Overrides Sub CopyLatestVersion(documentId As Integer, destinationPath As String)
      Throw New NotImplementedException()
    End Sub

    Public Overrides Function CopyActiveVersionToReadOnly(documentId As Integer) As Fundamentals.Model.Document
      Throw New NotImplementedException
    End Function

    Public Overrides Function ShowActiveVersionAsPdf(documentId As Integer, updateRecentlyUsed As Boolean) As Fundamentals.Model.Document
      Throw New NotImplementedException
    End Function

    Public Overrides Function ShowActiveVersionAsTif(documentId As Integer, updateRecentlyUsed As Boolean) As Fundamentals.Model.Document

      Throw New NotImplementedException

    End Function

    Public Overrides Function ShowSpecificVersion(documentId As Integer, versionId As Integer, Optional logAction As Boolean = False, Optional ignoreNamingTags As Boolean = False) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateDocumentFromUploadedFile(ByRef document As Fundamentals.Model.Document, uploadFileName As String, createDocumentPrerequisites As Fundamentals.Enums.CreateDocumentPrerequisites, cultureName As String, createType As Enums.CreateDocumentType, importToMailList As Boolean, ownCreatedDate As Boolean, customVersionMinor As Integer, customVersionMajor As Integer, resizeImage As Boolean, ByRef feedBackMessages As String, copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile, notUpdateMRU As Boolean, notDeleteSourceFile As Boolean) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateDocumentFromUploadedInOutlookFile(document As Fundamentals.Model.Document, uploadFileName As String, key As String, cultureName As String, starttWF As Boolean, resizeImage As Boolean, copyPartsToParentFile As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
      Throw New NotImplementedException("Database provider should not call CreateDocumentFromUploadedInOutlookFile")
    End Function

    Public Overrides Function CreateDocumentFromUploadedOfficeFile(document As Fundamentals.Model.Document, uploadFileName As String, key As String, cultureName As String, starttWF As Boolean, copyPartsToParentFile As Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile, keepCheckedOut As Boolean, createDocumentType As Fundamentals.Enums.CreateDocumentType, description As String) As Fundamentals.Model.Document
      Throw New NotImplementedException("Database provider should not call CreateDocumentFromUploadedOfficeFile")
    End Function

    Public Overrides Function CreateExternalDocumentLink(ByRef document As Fundamentals.Model.Document, cultureName As String) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateDocumentFromTemplate(document As Fundamentals.Model.Document, address As GartaNia.Fundamentals.Model.Users.Address, emailAddress As GartaNia.Fundamentals.Model.Users.EmailAddress, phone As GartaNia.Fundamentals.Model.Users.Phone, recordId As Integer, tableId As Fundamentals.Enums.TableId, cultureName As String, userTemplate As String, copyPartsToParentFile As GartaNia.Fundamentals.Model.Part.Part.CopyPartsFromDocumentToParentFile) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateDocumentRegistration(document As Fundamentals.Model.Document, cultureName As String, notUpdateMRU As Boolean) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CreateDocumentFromTemplateReference(document As Fundamentals.Model.Document, cultureName As String) As Fundamentals.Model.Document
      Throw New NotImplementedException("Database provider shouldn't call CreateDocumentFromTemplateReference method for this object type")
    End Function

    Public Overrides Function CreateTemplate(ByRef document As Fundamentals.Model.Document, destinationFileName As String, createType As Fundamentals.Enums.CreateDocumentType) As Fundamentals.Model.Document
      Throw New NotImplementedException()
    End Function

    Public Overrides Function Copy(documentId As Integer, destinationId As Integer, destinationNodeType As Fundamentals.Enums.NodeType, cultureName As String, withMerge As Boolean, Optional sourcePath As String = "", Optional newName As String = "", Optional setOffline As Boolean = True, Optional convertToPdf As Boolean = False, Optional emailGroupType As Fundamentals.Enums.EmailGroupType = Fundamentals.Enums.EmailGroupType.Undefined) As Integer
      Throw New NotImplementedException()
    End Function

    Public Overrides Function CopyTemplate(documentId As Integer, destinationId As Integer, destinationNodeType As Fundamentals.Enums.NodeType, newName As String) As Integer
      Throw New NotImplementedException()
    End Function

    Public Overrides Function SavePDFForVersion(documentId As Integer, HDPath As String, DSContentPath As String) As String
      Throw New NotImplementedException()
    End Function

    Public Overrides Function GetPDFForVersion(documentId As Integer, HDPath As String) As String
      Throw New NotImplementedException()
    End Function

    Public Overrides Function GetPDFForVersionDSPath(documentId As Integer) As String
      Throw New NotImplementedException()
    End Function

    Public Overrides Function IsConvertedToPdf(documentId As Integer) As Boolean
      Throw New NotImplementedException()
    End Function
    Public Overrides Function ArchiveToZip(documentListId As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.DocumentKey), destinationFileName As String) As String
      Throw New NotImplementedException
    End Function

    Public Overrides Function ConvertToOffice2007(document As Fundamentals.Model.Document, pathToConvertedDocument As String) As String
      Throw New NotImplementedException
    End Function

    ''' <summary>
    ''' This method is Shared, so it takes the provider explicitly. Any failure is passed on to the
    ''' caller, including a NULL output that CStr cannot convert. The ByRef arguments then keep
    ''' whatever they held before the failing step.
    ''' </summary>
    Public Shared Sub GetDocumentPermissionsForFixedStore(provider As Provider, documentId As Integer, ByRef userIdList As String, ByRef userIdListToBan As String)
      Dim connection As New SqlConnection(provider.ConnectionString)
      Try
        Dim command As New SqlCommand("PermissionChange_GetDocumentPermissions", connection)
        command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
        ' Size -1 makes the output parameter nvarchar(max), so long user-id lists are not
        ' truncated.
        command.Parameters.Add("@UserIdList", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output
        command.Parameters.Add("@UserIdListToBan", SqlDbType.NVarChar, -1).Direction = ParameterDirection.Output
        command.CommandType = CommandType.StoredProcedure
        ' The connection is opened only after the command is fully built. The Finally block still
        ' closes it if Open or the call fails.
        connection.Open()
        command.ExecuteNonQuery()
        userIdList = CStr(command.Parameters("@UserIdList").Value)
        userIdListToBan = CStr(command.Parameters("@UserIdListToBan").Value)
      Catch ex As Exception
        Throw
      Finally
        ' Close also runs after a rethrow, so the connection is released on both the success and
        ' the failure path.
        connection.Close()
      End Try
    End Sub

    Public Overrides Function EmptyRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean
      ' Both lists are replaced before any database work, so the caller never gets its old lists
      ' back. They may be partly filled if the method returns False.
      pathListForDelete = New GartaNiaObjectList(Of String)
      pathListForMove = New GartaNiaObjectList(Of String)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd = New SqlCommand("Document_EmptyRecycleBin", cn)
      ' Uses the provider's heavy timeout because emptying the whole recycle bin can run long.
      cmd.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
      cmd.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Read results to DataReader and add
        Dim rdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        'first part
        While rdr.Read
          ' First result set: one DocPath per row, added unchanged to the delete list.
          pathListForDelete.Add(rdr("DocPath").ToString)
        End While
        'last part
        rdr.NextResult()
        While rdr.Read
          ' Each move entry joins two columns with a semicolon. For example, PathAndAlias "A" and
          ' DocPath "B" give "A;B", and a NULL column becomes an empty string on its side of the
          ' ";".
          pathListForMove.Add(String.Format("{0};{1}", rdr("PathAndAlias").ToString, rdr("DocPath").ToString))
        End While
        Return True
      Catch
        ' Any failure while opening or reading is turned into False. Rows read before the failure
        ' stay in the lists.
        Return False
      Finally
        If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
          cn.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' The overload for one document: it fills only a delete list, using the two-column
    ''' "PathAndAlias;DocPath" format that the whole-bin overload uses for moves.
    ''' </summary>
    Public Overrides Function EmptyRecycleBin(userId As Integer, documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean
      pathListForDelete = New GartaNiaObjectList(Of String)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd = New SqlCommand("Document_EmptyRecycleBin_DocumentId", cn)
      cmd.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
      ' The integer ids are sent in parameters declared as NVarChar, so they arrive at the
      ' procedure as their text form.
      cmd.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = userId
      cmd.Parameters.Add("@DocumentId", SqlDbType.NVarChar).Value = documentId
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Read results to DataReader and add
        Dim rdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        'first part
        While rdr.Read
          ' Reads a single result set; no NextResult is called, so any further sets are ignored.
          pathListForDelete.Add(String.Format("{0};{1}", rdr("PathAndAlias").ToString, rdr("DocPath").ToString))
        End While
        Return True
      Catch
        Return False
      Finally
        If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
          cn.Close()
        End If
      End Try
    End Function


    ''' <summary>
    ''' Same parameters and output format as the per-document EmptyRecycleBin, but it calls
    ''' Document_GetPathListOnEmptyRecycleBin.
    ''' </summary>
    Public Overrides Function GetPathListOnEmptyRecycleBin(userId As Integer, documentId As Integer, ByRef pathListForDelete As GartaNiaObjectList(Of String)) As Boolean
      pathListForDelete = New GartaNiaObjectList(Of String)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd = New SqlCommand("Document_GetPathListOnEmptyRecycleBin", cn)
      cmd.CommandTimeout = DatabaseProvider.HeavySqlCommandTimeoutSeconds
      cmd.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = userId
      cmd.Parameters.Add("@DocumentId", SqlDbType.NVarChar).Value = documentId
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Read results to DataReader and add
        Dim rdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        'first part
        While rdr.Read
          ' Entries use the same "PathAndAlias;DocPath" layout, so callers can split them the same
          ' way as the EmptyRecycleBin lists.
          pathListForDelete.Add(String.Format("{0};{1}", rdr("PathAndAlias").ToString, rdr("DocPath").ToString))
        End While

        Return True
      Catch
        Return False
      Finally
        If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
          cn.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' Mirrors the whole-bin EmptyRecycleBin for templates, with the same two result sets and list
    ''' formats.
    ''' </summary>
    Public Overrides Function EmptyTemplateRecycleBin(ByRef pathListForDelete As GartaNiaObjectList(Of String), ByRef pathListForMove As GartaNiaObjectList(Of String)) As Boolean
      pathListForDelete = New GartaNiaObjectList(Of String)
      pathListForMove = New GartaNiaObjectList(Of String)

      Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim cmd = New SqlCommand("Document_EmptyTemplateRecycleBin", cn)
      ' No CommandTimeout is set here, so the SqlCommand default applies, not the provider's heavy
      ' timeout.
      cmd.Parameters.Add("@UserId", SqlDbType.NVarChar).Value = DatabaseProvider.UserId
      cmd.CommandType = CommandType.StoredProcedure
      Try
        cn.Open()
        ' Read results to DataReader and add
        Dim rdr As SqlDataReader = cmd.ExecuteReader(CommandBehavior.CloseConnection)
        'first part
        While rdr.Read
          pathListForDelete.Add(rdr("DocPath").ToString)
        End While
        'last part
        rdr.NextResult()
        While rdr.Read
          pathListForMove.Add(String.Format("{0};{1}", rdr("PathAndAlias").ToString, rdr("DocPath").ToString))
        End While
        Return True
      Catch
        Return False
      Finally
        If cn IsNot Nothing AndAlso cn.State = ConnectionState.Open Then
          cn.Close()
        End If
      End Try
    End Function

    ''' <summary>
    ''' A parentType of Nothing is the enum's zero value, and it is sent to the procedure as 0 like
    ''' any other value.
    ''' </summary>
    Public Overrides Function RestoreDocument(documentId As Integer, Optional parentId As Integer = 0, Optional parentType As Fundamentals.Enums.NodeType = Nothing) As Boolean

      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Dim command As New SqlCommand("Document_Restore", connection)
      command.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
      command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
      command.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
      command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
      ' The procedure's RETURN value is captured here and read after the call.
      command.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
      command.CommandType = CommandType.StoredProcedure
      Try
        connection.Open()
        command.ExecuteNonQuery()
      Finally
        connection.Close()
      End Try
      ' The return parameter is still readable after the connection closes. CType maps 0 to False
      ' and any other integer to True, for example a RETURN of 1 gives True.
      Return CType(command.Parameters("@ReturnId").Value, Boolean)

    End Function

    Public Overrides Sub ClearPublished(documentId As Integer)
      Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
      Try
        Dim command As New SqlCommand("Document_ClearPublished", connection)
        command.Parameters.Add("@documentId", SqlDbType.Int).Value = documentId
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        command.ExecuteNonQuery()
      Catch
      Finally
        connection.Close()
        ' Dispose follows Close, so the connection object is released whether or not the call
        ' succeeded.
        connection.Dispose()
      End Try
    End Sub
  End Class
End Namespace
