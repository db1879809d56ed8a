Imports System
Imports System.Data
Imports Microsoft.Data
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model

Namespace Model.Providers.Database

    ''' <summary>
    ''' Database-backed provider for template folders. Every operation runs one stored procedure on
    ''' its own connection.
    ''' </summary>
    Public Class TemplateFolder
        Inherits GartaNia.Fundamentals.Model.Providers.TemplateFolder

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return Provider
            End Get
        End Property
        ''' <summary>
        ''' Move the Template Folder into another node or root of the Templates tree
        ''' </summary>
        ''' <param name="templateFolderId"></param>
        ''' <param name="moveToId"></param>
        ''' <param name="moveToNodeType"></param>
        ''' <remarks></remarks>
        Public Overrides Sub Move(templateFolderId As Integer, moveToId As Integer, moveToNodeType As NodeType)
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As Microsoft.Data.SqlClient.SqlCommand

            ' Create command
            sqlCommand = New Microsoft.Data.SqlClient.SqlCommand("TemplateFolder_Move", sqlConnection)

            ' add the parameters for the command object
            sqlCommand.Parameters.Add("@FolderId", SqlDbType.Int).Value = templateFolderId
            sqlCommand.Parameters.Add("@Move2Id", SqlDbType.Int).Value = moveToId
            ' The enum is sent as its underlying Integer. The NodeType values must therefore equal
            ' the codes TemplateFolder_Move expects.
            sqlCommand.Parameters.Add("@NodeType", SqlDbType.Int).Value = CInt(moveToNodeType)

            ' define the command as stored procedure
            sqlCommand.CommandType = CommandType.StoredProcedure

            ' open connection and execute the store procedure
            Try
                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
            Finally
                'close the connection
                sqlConnection.Close()
            End Try

        End Sub
        ''' <summary>
        ''' deletes the Template Folder with the given id
        ''' </summary>
        ''' <param name="templateFolderId"> the unique identifier of the Template Folder to delete</param>
        ''' <remarks>
        ''' This mehod deletes the Template Folder with the given id and all references to it
        ''' </remarks>
        Public Overrides Sub Delete(templateFolderId As Integer)

            ' Create sql connection using the connection string of the provider
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)

            ' Create command
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentTemplateFolder_Delete", sqlConnection)

            ' Calls DocumentTemplateFolder_Delete with the folder id. Nothing is returned, so
            ' deleting an id with no row gives no signal.
            sqlCommand.Parameters.Add("@Id", SqlDbType.Int).Value = templateFolderId

            sqlCommand.CommandType = CommandType.StoredProcedure

            Try
                sqlConnection.Open()

                ' execute sp
                sqlCommand.ExecuteNonQuery()
            Finally
                sqlConnection.Close()
            End Try

        End Sub

        ''' <summary>
        ''' saves the Template Folder in the database
        ''' </summary>
        ''' <param name="templateFolder"> the Template Folder to save</param>
        ''' <returns>the unique identifier of the Template Folder</returns>
        ''' <remarks> This method saves the Template Folder object. If it is new, an insert statement is 
        ''' used to insert the object into the database. Otherwise an update statement saves the changes of 
        ''' the object.</remarks>
        Public Overrides Function Save(templateFolder As GartaNia.Fundamentals.Model.TemplateFolder) As Integer

            ' Returns the stored procedure's RETURN value as the folder id. A procedure that ends
            ' without an explicit RETURN yields 0.
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentTemplateFolder_Save", sqlConnection)

            Dim result As Integer = 0

            Try

                With sqlCommand.Parameters
                    .Add("@Id", SqlDbType.Int).Value = templateFolder.Id
                    .Add("@Name", SqlDbType.NVarChar, 255).Value = templateFolder.Name
                    .Add("@ParentId", SqlDbType.Int).Value = templateFolder.ParentId
                    .Add("@ParentType", SqlDbType.Float).Value = templateFolder.ParentType
                    ' A ReturnValue parameter receives the procedure's RETURN status whatever its
                    ' name or position. It is not passed to the procedure as an argument.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                    .Add("@Description", SqlDbType.NVarChar, 255).Value = templateFolder.Description
                End With

                sqlCommand.CommandType = CommandType.StoredProcedure

                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()
                ' The return value stays readable after the connection closes, because it is
                ' filled in when ExecuteNonQuery completes.
                sqlConnection.Close()

                ' Converts implicitly from Object to Integer. RETURN values in SQL Server are
                ' always int.
                result = sqlCommand.Parameters("@ReturnId").Value

            Finally
                ' This repeats the Close above so the connection also closes when an exception is
                ' thrown. Calling Close on a closed connection does nothing.
                sqlConnection.Close()
            End Try

            Return result

        End Function

        ''' <summary>
        ''' Checks whether the Template Folder is used in any other tables or objects of the application
        ''' </summary>
        ''' <param name="templateFolderId">the unique identifier of the Template Folder to check</param>
        ''' <returns>True if the given Template Folder id is used in any other table, false otherwise</returns>
        ''' <remarks>The method checks all tables which have a reference to DocumentTemplateFolder such as DocumentTemplate.
        ''' It returns false if the Template Folder is not used and true if it is used.
        ''' </remarks>
        Public Overrides Function InUse(templateFolderId As Integer) As Boolean

            ' The RETURN value of DocumentTemplateFolder_CheckDependence is converted to Boolean.
            ' Zero means not in use and any other value means in use, so a return of 2 gives True.
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentTemplateFolder_CheckDependence", sqlConnection)

            Try

                sqlCommand.Parameters.Add("@templateFolderId", SqlDbType.Int).Value = templateFolderId

                sqlCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue

                sqlCommand.CommandType = CommandType.StoredProcedure

                ' open connection and execute the store procedure
                sqlConnection.Open()
                sqlCommand.ExecuteNonQuery()

            Finally
                ' The return value is read after this Finally has closed the connection. That
                ' still works because it was set when ExecuteNonQuery completed.
                sqlConnection.Close()
            End Try

            ' return true if the template folder is used in any other table of the database
            Return sqlCommand.Parameters("@ReturnResult").Value

        End Function

        ''' <summary>
        ''' Checks whether an other Template Folder with the same name and parent folder exists in the data store or not.
        ''' </summary>
        ''' <param name="templateFolderId">the unique identifier of Template Folder to check (-1 if the folder is new)</param>
        ''' <param name="parentId">the unique identifier of the parent node of the node to check (0 if the parent is the root node)</param>
        ''' <param name="nodeType">the NodeType of the Template Folder to check</param>
        ''' <param name="parentType">the NodeType of the parent of the Template Folder to check</param>
        ''' <param name="name">the Name of the Template Folder to check</param>
        ''' <returns>False if the Template Folder does not exists, true otherwise</returns>
        ''' <remarks>If another Template Folder with the same name and parent folder exist in the data store, true is returned.</remarks>
        Public Overrides Function CheckName(templateFolderId As Integer, parentId As Integer, nodeType As NodeType, parentType As NodeType, name As String) As Boolean

            ' Returns True when the procedure's RETURN value is nonzero. Both enum arguments are
            ' sent as their underlying Integer.
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("TemplateFolder_CheckName", sqlConnection)

            sqlCommand.Parameters.Add("@Id", System.Data.SqlDbType.Int).Value = templateFolderId
            sqlCommand.Parameters.Add("@parentId", System.Data.SqlDbType.Int).Value = parentId
            sqlCommand.Parameters.Add("@type", System.Data.SqlDbType.Int).Value = nodeType
            sqlCommand.Parameters.Add("@parentType", System.Data.SqlDbType.Int).Value = parentType
            sqlCommand.Parameters.Add("@name", System.Data.SqlDbType.NVarChar, 255).Value = name
            sqlCommand.Parameters.Add("@ReturnId", System.Data.SqlDbType.Int).Direction = System.Data.ParameterDirection.ReturnValue

            sqlCommand.CommandType = CommandType.StoredProcedure

            Dim result As Boolean
            Try
                sqlConnection.Open()

                sqlCommand.ExecuteNonQuery()

                ' The return value is still available after Close, because it was filled in by
                ' ExecuteNonQuery.
                sqlConnection.Close()

                ' return true if the record exists, false if not
                result = sqlCommand.Parameters("@ReturnId").Value
            Finally
                sqlConnection.Dispose()
            End Try

            Return result

        End Function

        ''' <summary>
        ''' loads the Template Folder object with the given id from the data store
        ''' </summary>
        ''' <param name="templateFolderId">the unique identifier of the Template Folder to load</param>
        ''' <returns>the Template Folder Object with the given id</returns>
        ''' <remarks>This method loads the Template Folder object with the given id from the data store</remarks>
        Public Overrides Function LoadById(templateFolderId As Integer) As GartaNia.Fundamentals.Model.TemplateFolder

            ' Returns Nothing when no row matches. Only the first row is used if the procedure
            ' returns several.
            Dim templateFolder As GartaNia.Fundamentals.Model.TemplateFolder = Nothing

            Using dataReader As TemplateFolderLoadById = New TemplateFolderLoadById(TemplateFolderLoadById_DR(templateFolderId))
                If dataReader.Read Then
                    ' then create a Template Folder object
                    templateFolder = New GartaNia.Fundamentals.Model.TemplateFolder(DatabaseProvider)
                    ' fill the properties of the node object
                    FillProperties(templateFolder, dataReader)
                End If
            End Using

            Return templateFolder

        End Function

        ''' <summary>
        ''' 'helper method to fill the properties of an object with data of a row of the
        ''' returned Data Set from the data store. 
        ''' </summary>
        ''' <param name="ObjectData">an object of the Template Folder class to fill with the data
        ''' of a row from the returned Data Set from the data store.</param>
        ''' <param name="dr">Datareader to read data from</param>
        ''' <remarks></remarks>
        Private Sub FillProperties(ObjectData As GartaNia.Fundamentals.Model.TemplateFolder, dr As TemplateFolderLoadById)

            ' The RefFolderId column becomes ParentId, and the NodeType column becomes ParentType,
            ' not the folder's own type.
            ObjectData.Id = dr.FolderID
            ObjectData.Name = dr.FolderName
            ObjectData.ParentId = dr.RefFolderId
            ObjectData.ParentType = dr.NodeType
            ObjectData.Description = dr.Description

        End Sub
        ''' <summary>
        ''' Resolves column ordinals once, then reads by ordinal. The column names must match the
        ''' result set of DocumentTemplateFolder_SelectById.
        ''' </summary>
        Private Class TemplateFolderLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _FolderID As Integer
            Private _RefFolderId As Integer
            Private _NodeType As Integer
            Private _FolderName As Integer
            Private _Description As Integer

            Public Sub New(ByVal dataReader As Microsoft.Data.SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub
            Protected Overrides Sub GetOrdinal()

                _FolderID = GartaNiaDB.SQLDataReader.GetOrdinal("FolderID")
                _RefFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("RefFolderId")
                _NodeType = GartaNiaDB.SQLDataReader.GetOrdinal("NodeType")
                _FolderName = GartaNiaDB.SQLDataReader.GetOrdinal("FolderName")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")

            End Sub

            Public ReadOnly Property FolderID() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FolderID)
                End Get
            End Property
            Public ReadOnly Property RefFolderId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RefFolderId)
                End Get
            End Property
            Public ReadOnly Property NodeType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_NodeType)
                End Get
            End Property
            Public ReadOnly Property FolderName() As String
                Get
                    Return GartaNiaDB.GetString(_FolderName)
                End Get
            End Property
            Public ReadOnly Property Description() As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' helper method to return the singe row of the corresponding  
        ''' stored procedure.
        ''' </summary>
        ''' <param name="id">the unique identifier of the row to select</param>
        ''' <returns>the SqlDataReader whitch can be used to read the row.</returns>
        ''' <remarks>
        ''' The reader has to be close as soon as possible in the calling method
        ''' </remarks>
        Private Function TemplateFolderLoadById_DR(id As Integer) As Microsoft.Data.SqlClient.SqlDataReader
            ' The reader owns the connection through CloseConnection. Disposing the reader is the
            ' only thing that closes it.
            Dim sqlConnection As New Microsoft.Data.SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim sqlCommand As New Microsoft.Data.SqlClient.SqlCommand("DocumentTemplateFolder_SelectById", sqlConnection)

            sqlCommand.Parameters.Add("@Id", System.Data.SqlDbType.Int).Value = id

            sqlCommand.CommandType = CommandType.StoredProcedure
            sqlConnection.Open()
            Return sqlCommand.ExecuteReader(CommandBehavior.CloseConnection)

        End Function

    End Class

End Namespace
