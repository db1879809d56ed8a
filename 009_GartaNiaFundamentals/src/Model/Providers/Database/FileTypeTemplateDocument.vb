' Stores and reads file-type template document records through SQL Server stored procedures, using
' the connection string and user id of the database provider passed to the constructor. Save,
' Delete and the existence check each open their own connection, run one procedure and close the
' connection in a Finally block. The two loads follow a shared pattern. A private function opens a
' connection and returns a reader tied to it with CommandBehavior.CloseConnection. A nested
' wrapper class exposes that reader's columns as typed properties, and an overloaded
' FillProperties copies them onto new model objects before the wrapper is closed in Finally.
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Enums

Namespace Model.Providers.Database
    ''' <summary>
    ''' Database implementation of the provider base type, where each public override maps onto
    ''' exactly one stored procedure.
    ''' </summary>
    Public Class FileTypeTemplateDocument
        Inherits GartaNia.Fundamentals.Model.Providers.FileTypeTemplateDocument

        Public Sub New(ByVal provider As GartaNia.Fundamentals.Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Casts the base Provider to the database Provider to reach ConnectionString and UserId;
        ''' the constructor only accepts a database Provider, so the cast matches what was passed
        ''' there.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As GartaNia.Fundamentals.Model.Providers.Database.Provider
            Get
                Return CType(Provider, GartaNia.Fundamentals.Model.Providers.Database.Provider)
            End Get
        End Property

#Region " Save "

        ''' <summary>
        ''' Returns whatever integer the procedure returns; the copy flag and source file type id
        ''' are passed straight through to the procedure without being checked here.
        ''' </summary>
        Public Overrides Function Save(ByVal fileTypeTemplateDocument As GartaNia.Fundamentals.Model.FileTypeTemplateDocument, ByVal isCopyFromFileType As Boolean, ByVal fileTypeIdAsSourceOfCopy As Integer) As Integer
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("FileTypeTemplateDocument_Save", dbConnection)

            dbCommand.Parameters.Add("@FileTypeTemplateDocumentId", SqlDbType.Int).Value = fileTypeTemplateDocument.FileTypeTemplateDocumentId
            dbCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = fileTypeTemplateDocument.DocumentId
            dbCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = fileTypeTemplateDocument.ParentId
            dbCommand.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(fileTypeTemplateDocument.ParentType)
            dbCommand.Parameters.Add("@IsPublished", SqlDbType.Bit).Value = fileTypeTemplateDocument.IsPublished
            dbCommand.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeTemplateDocument.FileTypeId
            ' The acting user comes from the provider instance rather than from the document, so
            ' every save through one provider is attributed to the same user.
            dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            dbCommand.Parameters.Add("@IsCopyFromFileType", SqlDbType.Int).Value = isCopyFromFileType
            dbCommand.Parameters.Add("@FileTypeIdAsSourceOfCopy", SqlDbType.Int).Value = fileTypeIdAsSourceOfCopy
            ' A ReturnValue parameter receives the procedure's RETURN status integer, not a result
            ' set column, which is why ExecuteNonQuery is enough below.
            dbCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

            dbCommand.CommandType = CommandType.StoredProcedure

            Dim returnValue As Integer
            Try
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
                ' Read only after execution succeeds; if Open or ExecuteNonQuery throws, the
                ' exception propagates after Finally and the default 0 is never returned.
                returnValue = CInt(dbCommand.Parameters("@ReturnId").Value)
            Finally
                ' Closing in Finally returns the connection even when the procedure raises an
                ' error.
                dbConnection.Close()
            End Try
            Return returnValue
        End Function

#End Region

#Region " Delete "

        ''' <summary>
        ''' Deletion is keyed by both the template document id and the file type id, and also sends
        ''' the provider's user id.
        ''' </summary>
        Public Overrides Sub Delete(ByVal fileTypeTemplateDocumentId As Integer, ByVal fileTypeId As Integer)
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("FileTypeTemplateDocument_Delete", dbConnection)

            dbCommand.Parameters.Add("@FileTypeTemplateDocumentId", SqlDbType.Int).Value = fileTypeTemplateDocumentId
            dbCommand.Parameters.Add("@FileTypeId", SqlDbType.Int).Value = fileTypeId
            dbCommand.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            dbCommand.CommandType = CommandType.StoredProcedure

            Try
                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try
        End Sub

#End Region

#Region " Load "

        ''' <summary>
        ''' Always returns a list object; when the parent has no template documents the list is
        ''' simply empty.
        ''' </summary>
        Public Overrides Function LoadByParent(ByVal parentId As Integer, ByVal parentType As NodeType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.FileTypeTemplateDocument)

            Dim fileTypeTemplateDocuments As New GartaNiaObjectList(Of Model.FileTypeTemplateDocument)
            Dim templateDocument As Model.FileTypeTemplateDocument
            Dim dr As FileTypeTemplateDocumentLoadByParentId_Wrapper = Nothing

            Try
                ' If the reader function throws before returning, dr stays Nothing and the Finally
                ' block skips Close.
                dr = New FileTypeTemplateDocumentLoadByParentId_Wrapper(FileTypeTemplateDocumentLoadByParentId(parentId, parentType))
                While dr.Read
                    ' A new model per row keeps rows from sharing state; each is bound to the same
                    ' database provider.
                    templateDocument = New Model.FileTypeTemplateDocument(DatabaseProvider)
                    FillProperties(templateDocument, dr)
                    fileTypeTemplateDocuments.Add(templateDocument)
                End While
            Finally
                If dr IsNot Nothing Then
                    ' The reader was opened with CommandBehavior.CloseConnection, so ending the
                    ' reader here is what releases the connection for this load.
                    dr.Close()
                End If
            End Try
            Return fileTypeTemplateDocuments
        End Function

        ''' <summary>
        ''' Overload picked by the wrapper type; this one also copies Title into Name and the
        ''' Extension. CType to NodeType accepts any integer, so an unknown ParentType value passes
        ''' through unchanged.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As GartaNia.Fundamentals.Model.FileTypeTemplateDocument, ByVal dr As FileTypeTemplateDocumentLoadByParentId_Wrapper)
            objectData.FileTypeTemplateDocumentId = dr.FileTypeTemplateDocumentId
            objectData.ParentId = dr.ParentId
            objectData.ParentType = CType(dr.ParentType, NodeType)
            objectData.DocumentId = dr.DocumentId
            objectData.Name = dr.Title
            objectData.Extension = dr.Extension
            objectData.IsPublished = dr.IsPublished
        End Sub

        ''' <summary>
        ''' Deliberately leaves the connection open on return; ownership passes to the reader, and
        ''' closing the reader closes the connection.
        ''' </summary>
        Private Function FileTypeTemplateDocumentLoadByParentId(ByVal parentId As Integer, ByVal parentType As NodeType) As SqlDataReader
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("FileTypeTemplateDocument_LoadByParent", dbConnection)

            dbCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            dbCommand.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
            dbCommand.CommandType = CommandType.StoredProcedure

            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' The Integer fields hold column ordinals rather than values, so each property getter
        ''' reads its column by position.
        ''' </summary>
        Private Class FileTypeTemplateDocumentLoadByParentId_Wrapper
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _FileTypeTemplateDocumentId As Integer
            Private _DocumentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            ''' <summary>
            ''' Title and Extension are string columns, but these fields are Integer because they
            ''' store positions.
            ''' </summary>
            Private _Title As Integer
            Private _Extension As Integer
            Private _IsPublished As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure's result
            ''' set lacks any of these column names, so renaming a column in the procedure breaks
            ''' this mapping.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FileTypeTemplateDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeTemplateDocumentId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
                _Extension = GartaNiaDB.SQLDataReader.GetOrdinal("Extension")
                _IsPublished = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublished")
            End Sub

            Public ReadOnly Property FileTypeTemplateDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeTemplateDocumentId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

            Public ReadOnly Property Extension As String
                Get
                    Return GartaNiaDB.GetString(_Extension)
                End Get
            End Property

            Public ReadOnly Property IsPublished As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublished)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Unlike the LoadByParent wrapper, this one has no Title or Extension, so documents from
        ''' LoadById leave Name and Extension unset.
        ''' </summary>
        Private Class FileTypeTemplateDocumentLoadById
            Inherits Database.Provider.StoredProcedureWrapperBase

            Private _FileTypeTemplateDocumentId As Integer
            Private _DocumentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _IsPublished As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _FileTypeTemplateDocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("FileTypeTemplateDocumentId")
                _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _IsPublished = GartaNiaDB.SQLDataReader.GetOrdinal("IsPublished")
            End Sub

            Public ReadOnly Property FileTypeTemplateDocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileTypeTemplateDocumentId)
                End Get
            End Property

            Public ReadOnly Property DocumentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property

            Public ReadOnly Property ParentId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property

            Public ReadOnly Property ParentType As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property

            Public ReadOnly Property IsPublished As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_IsPublished)
                End Get
            End Property

        End Class


        ''' <summary>
        ''' Builds the parameters inside Try so the connection is closed even if adding them fails.
        ''' </summary>
        Public Overrides Function FileTypeTemplateDocumentExists(ByVal parentId As Integer, ByVal parentType As NodeType, ByVal documentId As Integer) As Boolean
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("FileTypeTemplateDocument_Exists", dbConnection)

            Try

                dbCommand.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
                dbCommand.Parameters.Add("@ParentType", SqlDbType.Int).Value = CInt(parentType)
                dbCommand.Parameters.Add("@DocumentId", SqlDbType.Int).Value = documentId
                dbCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                dbCommand.CommandType = CommandType.StoredProcedure

                dbConnection.Open()
                dbCommand.ExecuteNonQuery()
            Finally
                dbConnection.Close()
            End Try

            ' Return values stay on the parameter after the connection closes; CBool maps 0 to
            ' False and any nonzero value, for example 1, to True.
            Return CBool(dbCommand.Parameters("@ReturnResult").Value)
        End Function

        ''' <summary>
        ''' Returns Nothing when no row matches the id, so callers must check before use.
        ''' </summary>
        Public Overrides Function LoadById(ByVal fileTypeTemplateDocumentId As Integer) As GartaNia.Fundamentals.Model.FileTypeTemplateDocument

            Dim templateDocument As GartaNia.Fundamentals.Model.FileTypeTemplateDocument = Nothing
            Dim dr As FileTypeTemplateDocumentLoadById = Nothing

            Try
                dr = New FileTypeTemplateDocumentLoadById(FileTypeTemplateDocumentLoadById_DR(fileTypeTemplateDocumentId))
                ' If rather than While: only the first row is used and any further rows are
                ' ignored.
                If dr.Read Then
                    templateDocument = New Model.FileTypeTemplateDocument(DatabaseProvider)
                    FillProperties(templateDocument, dr)
                End If
            Finally
                If dr IsNot Nothing Then
                    dr.Close()
                End If
            End Try

            Return templateDocument
        End Function

        ''' <summary>
        ''' Same mapping as the other overload minus Name and Extension, which this result set does
        ''' not carry.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.FileTypeTemplateDocument, ByVal dr As FileTypeTemplateDocumentLoadById)
            objectData.FileTypeTemplateDocumentId = dr.FileTypeTemplateDocumentId
            objectData.ParentId = dr.ParentId
            objectData.ParentType = CType(dr.ParentType, NodeType)
            objectData.DocumentId = dr.DocumentId
            objectData.IsPublished = dr.IsPublished
        End Sub

        ''' <summary>
        ''' Same ownership pattern as the parent load: the connection stays open and closes with the
        ''' returned reader.
        ''' </summary>
        Private Function FileTypeTemplateDocumentLoadById_DR(ByVal fileTypeTemplateDocumentId As Integer) As SqlDataReader
            Dim dbConnection As SqlConnection = New SqlConnection(DatabaseProvider.ConnectionString)
            Dim dbCommand As SqlCommand = New SqlCommand("FileTypeTemplateDocument_LoadById", dbConnection)

            dbCommand.Parameters.Add("@FileTypeTemplateDocumentId", SqlDbType.Int).Value = fileTypeTemplateDocumentId
            dbCommand.CommandType = CommandType.StoredProcedure

            dbConnection.Open()
            Return dbCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

    End Class
End Namespace
