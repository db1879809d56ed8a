' Implements the database side of document and template lookups by calling SQL Server stored
' procedures. Each load method uses the same pattern. A private helper opens a connection, builds
' a stored-procedure command and returns a SqlDataReader opened with
' CommandBehavior.CloseConnection, so closing the reader also releases the connection. The public
' method wraps that reader in a typed wrapper and builds one new Model.Document per row through
' the FillProperties overload that matches the wrapper's type, then closes the wrapper in a
' Finally block. The two non-query calls open, execute and close their connection within a single
' method. User display names are looked up row by row through UserInformation.LoadById, so large
' result sets trigger many extra lookups.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    Partial Public Class Document
        Inherits Providers.Document

#Region "IsDeletedMultiple"

        ''' <summary>
        ''' Returns the integer that the Document_IsDeletedMultiple procedure passes back through
        ''' its RETURN statement, not a row count or a result set. The whole id list travels as one
        ''' string, and the procedure decides how to split it.
        ''' </summary>
        Public Overrides Function IsDeletedMultiple(idListString As String) As Integer
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_IsDeletedMultiple", connection)

            Try
                ' No size is given, so SqlClient takes the length from the value itself and the
                ' whole list is sent however long it is.
                command.Parameters.Add("@idListString", SqlDbType.NVarChar).Value = idListString
                ' A ReturnValue parameter is not one of the procedure's declared parameters. It
                ' only receives the RETURN status, so its name need not match anything on the
                ' server.
                command.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                command.CommandType = CommandType.StoredProcedure

                ' Open is inside the Try, so the Finally runs even when opening fails. Calling
                ' Close on a connection that never opened does not throw.
                connection.Open()
                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try

            ' The return value is filled in once ExecuteNonQuery completes, so it can still be
            ' read after the connection is closed. If execution threw, control never reaches this
            ' line and the exception propagates to the caller.
            Return CInt(command.Parameters("@ReturnResult").Value)
        End Function

#End Region

#Region "GetDocumentsByCheckBox"

        ''' <summary>
        ''' Returns the documents that the Document_GetDocumentsByCheckBox procedure yields for a
        ''' file number and a checkbox name. If no rows match, the result is an empty list rather
        ''' than Nothing.
        ''' </summary>
        Public Overrides Function GetDocumentsByCheckBox(FileNumber As String, CheckBoxName As String) As GartaNiaObjectList(Of Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim dr As SQL_GetDocumentsByCheckBox

            Try
                ' The helper hands back an open reader that owns its connection. The wrapper
                ' exposes each column as a typed property, which Document_FillProperties reads.
                dr = New SQL_GetDocumentsByCheckBox(GetDocumentsByCheckBox_DR(FileNumber, CheckBoxName))
                While dr.Read()
                    ' A new Document is created for each row and bound to DatabaseProvider, so
                    ' rows never share an instance.
                    Dim ObjectData As New Model.Document(DatabaseProvider)
                    Document_FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                ' dr stays Nothing when the helper throws before the wrapper exists, so Close is
                ' only called on a wrapper that was actually created.
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Copies one reader row into the document. For the creator, last editor, publisher and
        ''' properties editor, it also stores a display name resolved through
        ''' UserInformation.LoadById from the id and the row's name column. Unlike the template
        ''' overloads, this one also fills the file status, status and deletion fields.
        ''' </summary>
        Private Sub Document_FillProperties(ByVal ObjectData As Model.Document, ByVal dr As SQL_GetDocumentsByCheckBox)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.FileId = dr.FileId
            ObjectData.FileStatus = dr.FileStatus
            ObjectData.Title = dr.Title
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each LoadById call runs once per row. This overload makes five such calls, so a
            ' result of 20 rows leads to 100 user lookups.
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ' LastUsed is the local time at the moment of loading, not a stored value. Loading the
            ' same row twice gives different timestamps.
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.Status = dr.Status
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedById = dr.DeletedBy
            ObjectData.DeletedRefNodeId = dr.DeletedRefNodeId
            ObjectData.DeletedRefNodeType = dr.DeletedNodeType
            ' Unlike the other user fields, DeletedBy keeps the whole UserInformation object
            ' rather than only its display name. An empty string is passed in place of a name
            ' column.
            ObjectData.DeletedBy = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.DeletedBy, "")
            ObjectData.Properties_LastEdited = dr.Properties_LastEdited
            ObjectData.Properties_LastEditedBy = dr.Properties_LastEditedBy
            ObjectData.Properties_LastEditedBy_Name = dr.Properties_LastEditedBy_Name
            ObjectData.Properties_LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.Properties_LastEditedBy, dr.Properties_LastEditedBy_Name).DisplayName
            ObjectData.Link = dr.Link
            ObjectData.LinkType = dr.LinkType
            ObjectData.MailListId = dr.MailListId
        End Sub

        ''' <summary>
        ''' Opens the connection before the Try. If Open fails, no reader exists and the exception
        ''' simply propagates. On success the returned reader owns the connection through
        ''' CloseConnection, so the caller must close the reader (here through the wrapper) to
        ''' release it.
        ''' </summary>
        Private Function GetDocumentsByCheckBox_DR(FileNumber As String, CheckBoxName As String) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_GetDocumentsByCheckBox", connection)

            ' The sizes 30 and 50 cap what is sent. A 35-character file number would reach the
            ' procedure as only its first 30 characters.
            command.Parameters.Add("@FileNumber", SqlDbType.NVarChar, 30).Value = FileNumber
            command.Parameters.Add("@CheckBoxName", SqlDbType.NVarChar, 50).Value = CheckBoxName
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                ' If ExecuteReader throws, the Catch closes the connection that would otherwise
                ' stay open. The bare Throw then rethrows the original exception with its stack
                ' intact.
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "UpdateAllMarkedInLIst"

        ''' <summary>
        ''' Sends the id list as one string together with the current user's id. Nothing is
        ''' returned, and the connection is closed even when ExecuteNonQuery throws.
        ''' </summary>
        Public Overrides Sub UpdateAllMarkedInLIst(documentsIds As String)
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("OfflineDocument_UpdateAllMarkedInLIst", connection)

            ' No size is set, so the length comes from the value and the whole id list string is
            ' sent in one parameter.
            command.Parameters.Add("@DocumentIds", SqlDbType.NVarChar).Value = documentsIds
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.CommandType = CommandType.StoredProcedure

            Try
                connection.Open()

                command.ExecuteNonQuery()
            Finally
                connection.Close()
            End Try
        End Sub

#End Region

#Region "LoadTemplatesByParentId"

        ''' <summary>
        ''' Returns the templates under templateFolderId. The checkPermissions flag goes to the
        ''' procedure as a bit together with the current user's id. A folder with no rows gives an
        ''' empty list.
        ''' </summary>
        Public Overrides Function LoadTemplatesByParentId(templateFolderId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim ObjectData As Model.Document
            Dim dr As DocumentLoadTemplatesByParentId_Wrapper

            Try
                dr = New DocumentLoadTemplatesByParentId_Wrapper(DocumentLoadTemplatesByParentId(templateFolderId, checkPermissions))

                While dr.Read
                    ObjectData = New Fundamentals.Model.Document(DatabaseProvider)
                    ' Which FillProperties overload runs is decided at compile time from the
                    ' declared type of dr. Changing the wrapper type silently switches the
                    ' overload, and with it the set of properties that get filled.
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Fills the template fields, including EmailSubject, DefaultNameFormat and DisableMerge.
        ''' It does not set FileStatus, Status or the deletion fields, which keep whatever a new
        ''' Document starts with.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As DocumentLoadTemplatesByParentId_Wrapper)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.EmailSubject = dr.EmailTemplateSubject
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Resolves creator and editor names per row, just as Document_FillProperties does.
            ' Here there are three lookups per row instead of five.
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
        End Sub

        ''' <summary>
        ''' Used only by LoadReportTemplatesByFileTypeId. It matches the parent-id overload except
        ''' that it reads no email subject, because the report wrapper is a separate type with its
        ''' own columns.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As DocumentLoadReportTemplatesByFileTypeId_Wrapper)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
        End Sub

        ''' <summary>
        ''' Builds the call to Document_LoadTemplateByParentId, whose name is singular, unlike the
        ''' public method. Parameter names must match the procedure's declared names exactly.
        ''' </summary>
        Private Function DocumentLoadTemplatesByParentId(parentId As Integer, checkPermissions As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadTemplateByParentId", connection)

            command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            ' A Boolean sent as SqlDbType.Bit arrives as 1 for True and 0 for False.
            command.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                ' On success the reader keeps the connection open until the caller closes it. On
                ' failure the Catch below closes it and rethrows.
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "LoadFavouriteTemplates"

        Public Overrides Function LoadFavouriteTemplates(parentId As Integer, parentType As NodeType) As GartaNiaDictionary(Of Fundamentals.Model.Document, Fundamentals.Model.Document.TemplateLoadType)

        End Function

#End Region

#Region "LoadRelatedTemplates"

        ''' <summary>
        ''' Returns the templates related to the node given by parentId and parentType. The
        ''' loadOnlyDocx flag is forwarded to the procedure as a bit, along with the current user's
        ''' id.
        ''' </summary>
        Public Overrides Function LoadRelatedTemplates(parentId As Integer, parentType As NodeType, loadOnlyDocx As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim ObjectData As Model.Document
            Dim dr As DocumentLoadRelatedTemplates_Wrapper

            Try
                dr = New DocumentLoadRelatedTemplates_Wrapper(DocumentLoadRelatedTemplates(parentId, parentType, loadOnlyDocx))

                ' Each row becomes its own Document. The overload used here adds extra lookups per
                ' row, such as building the template path.
                While dr.Read()
                    ObjectData = New Model.Document(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Adds preview and thumbnail paths, a computed template path, an active version holding
        ''' only major and minor numbers, a creation path and a description to the usual template
        ''' fields.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Document, ByVal dr As DocumentLoadRelatedTemplates_Wrapper)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ObjectData.PathToPreview = dr.PathToPreview
            ObjectData.PathToThumbnail = dr.PathToThumbnail

            ' Makes one more database-backed call per row. It passes the document id as the node
            ' together with NodeType.TemplateFolder and two False flags, and stores the resulting
            ' string.
            ObjectData.TemplatePath = Model.PathElement.GetPathString(DatabaseProvider, dr.DocumentId, Fundamentals.Enums.NodeType.TemplateFolder, False, False)
            ' A fresh DocumentVersion is created before the With block, so the version numbers
            ' assigned next land on this object. Any other version data stays at the constructor's
            ' defaults.
            ObjectData.ActiveVersion = New Model.DocumentVersion(DatabaseProvider)
            With ObjectData
                .ActiveVersion.MajorVersion = dr.MajorVersion
                .ActiveVersion.MinorVersion = dr.MinorVersion
                .CreationPath = dr.CreationPath
                .Description = dr.Description
            End With
        End Sub

        Private Function DocumentLoadRelatedTemplates(parentId As Integer, parentType As NodeType, loadOnlyDocx As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadRelatedTemplates", connection)

            command.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            ' The NodeType enum is sent as its underlying integer, so renumbering the enum changes
            ' what the procedure receives.
            command.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@LoadOnlyDocx", SqlDbType.Bit).Value = loadOnlyDocx
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "LoadAllRelatedTemplates"

        ''' <summary>
        ''' Takes no filter arguments. Only the current user's id reaches the procedure, and every
        ''' row it returns becomes a Document.
        ''' </summary>
        Public Overrides Function LoadAllRelatedTemplates() As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim ObjectData As Model.Document
            Dim dr As DocumentLoadAllRelatedTemplates_Wrapper

            Try
                dr = New DocumentLoadAllRelatedTemplates_Wrapper(DocumentLoadAllRelatedTemplates())

                While dr.Read()
                    ObjectData = New Model.Document(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Differs from the other template overloads: it reads no FileId column, and its With block
        ''' stores FileTypeId in FileId instead. It sets no preview paths or description.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Document, ByVal dr As DocumentLoadAllRelatedTemplates_Wrapper)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.Title = dr.Title
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
            ' Each row triggers its own path lookup through PathElement.GetPathString, using the
            ' template-folder node type.
            ObjectData.TemplatePath = Model.PathElement.GetPathString(DatabaseProvider, dr.DocumentId, Fundamentals.Enums.NodeType.TemplateFolder, False, False)
            ObjectData.ActiveVersion = New Model.DocumentVersion(DatabaseProvider)
            With ObjectData
                .ActiveVersion.MajorVersion = dr.MajorVersion
                .ActiveVersion.MinorVersion = dr.MinorVersion
                .CreationPath = dr.CreationPath
                ' FileId here holds the value of the FileTypeId column, so code reading FileId on
                ' these documents gets a file type id.
                .FileId = dr.FileTypeId
            End With
        End Sub

        ''' <summary>
        ''' Sends only the current user's id. As with the other helpers, the returned reader must be
        ''' closed to release its connection.
        ''' </summary>
        Private Function DocumentLoadAllRelatedTemplates() As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadAllRelatedTemplates", connection)

            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "LoadRelatedTemplatesByFileTypeId"

        ''' <summary>
        ''' Unlike the sibling helpers, this method passes the user id to its helper as an argument.
        ''' Any user id therefore has to come in through that call.
        ''' </summary>
        Public Overrides Function LoadRelatedTemplatesByFileTypeId(fileTypeId As Integer, checkPermissions As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim ObjectData As Model.Document
            Dim dr As DocumentLoadRelatedTemplatesByFileTypeId_Wrapper

            Try
                dr = New DocumentLoadRelatedTemplatesByFileTypeId_Wrapper(DocumentLoadRelatedTemplatesByFileTypeId(fileTypeId, DatabaseProvider.UserId, checkPermissions))

                While dr.Read()
                    ObjectData = New Model.Document(DatabaseProvider)
                    ' Resolves to the overload for
                    ' DocumentLoadRelatedTemplatesByFileTypeId_Wrapper, which fills plain template
                    ' fields with no path or version data.
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        ''' <summary>
        ''' Fills the same fields as the report-template overload, FileId included. It adds no email
        ''' subject, preview, path or version.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Document, ByVal dr As DocumentLoadRelatedTemplatesByFileTypeId_Wrapper)
            ObjectData.Id = dr.DocumentId
            ObjectData.ParentId = dr.RefNodeId
            ObjectData.ParentType = dr.NodeType
            ObjectData.FileId = dr.FileId
            ObjectData.Title = dr.Title
            ObjectData.DocumentTypeId = dr.DocumentTypeId
            ObjectData.Guid = dr.GUID
            ObjectData.CheckOutPath = dr.CheckOutPath
            ObjectData.CheckOutToId = dr.CheckOutTo
            ObjectData.DocumentStoreId = dr.DocumentStoreId
            ObjectData.Deleted = dr.Deleted
            ObjectData.Name = dr.Name
            ObjectData.Extension = dr.Extension
            ObjectData.CustomData = dr.CustomData
            ObjectData.Created = dr.Created
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedBy_Name = dr.CreatedBy_Name
            ObjectData.CreatedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            ObjectData.LastEdited = dr.LastEdited
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedBy_Name = dr.LastEditedBy_Name
            ObjectData.LastEditedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            ObjectData.LastUsed = DateTime.Now
            ObjectData.Type = dr.Type
            ObjectData.TemplateId = dr.TemplateId
            ObjectData.Summary = dr.Summary
            ObjectData.Number = dr.Number
            ObjectData.Published = dr.Published
            ObjectData.PublishedBy = dr.PublishedBy
            ObjectData.PublishedBy_Name = dr.PublishedBy_Name
            ObjectData.PublishedBy_DisplayName = Model.Users.UserInformation.LoadById(MyBase.Provider, dr.PublishedBy, dr.PublishedBy_Name).DisplayName
            ObjectData.DefaultNameFormat = dr.DefaultNameFormat
            ObjectData.DisableMerge = dr.DisableMerge
        End Sub

        ''' <summary>
        ''' userId is the value given by the caller, not one read from DatabaseProvider inside the
        ''' helper.
        ''' </summary>
        Private Function DocumentLoadRelatedTemplatesByFileTypeId(fileTypeId As Int32, userId As Integer, checkPermissions As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadRelatedTemplatesByFileTypeId", connection)

            command.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            command.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region

#Region "LoadReportTemplatesByFileTypeId"

        ''' <summary>
        ''' Returns report templates for a file type, filled by the
        ''' DocumentLoadReportTemplatesByFileTypeId_Wrapper overload of FillProperties. No matching
        ''' rows gives an empty list.
        ''' </summary>
        Public Overrides Function LoadReportTemplatesByFileTypeId(fileTypeId As Integer, checkPermission As Boolean) As GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim result As New GartaNiaObjectList(Of Fundamentals.Model.Document)
            Dim ObjectData As Model.Document
            Dim dr As DocumentLoadReportTemplatesByFileTypeId_Wrapper

            Try
                dr = New DocumentLoadReportTemplatesByFileTypeId_Wrapper(DocumentLoadReportTemplatesByFileTypeId(fileTypeId, checkPermission))

                While dr.Read()
                    ObjectData = New Model.Document(DatabaseProvider)
                    FillProperties(ObjectData, dr)
                    result.Add(ObjectData)
                End While
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return result
        End Function

        Private Function DocumentLoadReportTemplatesByFileTypeId(fileTypeId As Integer, checkPermission As Boolean) As SqlDataReader
            Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim command As New SqlCommand("Document_LoadReportTemplatesByFileTypeId", connection)

            command.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
            command.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            command.Parameters.Add("@CheckPermission", SqlDbType.Bit).Value = checkPermission
            command.CommandType = CommandType.StoredProcedure

            connection.Open()

            Try
                ' The reader is returned still owning the connection. The Finally in the public
                ' method closes it through the wrapper.
                Return command.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                connection.Close()
                Throw
            End Try
        End Function

#End Region


    End Class
End Namespace
