' Persists form folders in SQL Server through stored procedures, filling in the abstract
' operations of the general form folder provider. Each operation opens its own connection from the
' owning database provider, runs one procedure and closes the connection in a Finally block.
' Loading goes through a reader that a private wrapper class reads by column ordinals, and
' FillProperties copies one row into a new WFForm.FormFolder, looking up display names for the
' creating and last editing users. Delete calls InUse first and refuses to remove a folder the
' database reports as used, and Move records the destination node in the recently used list once
' the procedure has succeeded.
Imports System
Imports Microsoft.Data.SqlClient
Imports System.Data

Namespace Model.Providers.Database
    Public Class FormFolder
        Inherits Providers.FormFolder

#Region " Class Member Declarations "
        ''' <summary>
        ''' Casts the base provider to the database provider so connection strings and user ids are
        ''' reachable; a provider of any other type makes CType throw InvalidCastException.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

        Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

        Public Overrides Function CheckName(formFolderId As Integer, parentId As Integer, parentType As Enums.NodeType, name As String, copyPrompt As String, ByRef candidateName As String) As Boolean

        End Function

        ''' <summary>
        ''' Throws Exceptions.ObjectIsUsed before touching the row when InUse reports the folder as
        ''' used; otherwise the current user's id is passed along with the folder id to
        ''' FormFolder_DeleteById.
        ''' </summary>
        Public Overrides Sub Delete(formFolderId As Integer)
            If InUse(formFolderId) Then Throw New Exceptions.ObjectIsUsed

            Dim DB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCmd As New SqlCommand("FormFolder_DeleteById", DB)
            SQLCmd.Parameters.Add("@formFolderId", SqlDbType.Int).Value = formFolderId
            SQLCmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.CurrentUser.UserId
            SQLCmd.CommandType = CommandType.StoredProcedure
            Try
                DB.Open()
                SQLCmd.ExecuteNonQuery()
            Finally
                ' Closing in Finally releases the connection even when the procedure raises an
                ' error, which then propagates to the caller.
                DB.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Gets the answer from the integer return value of FormFolder_InUse rather than from a
        ''' result set.
        ''' </summary>
        Public Overrides Function InUse(formFolderId As Integer) As Boolean
            Dim DB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCmd As New SqlCommand("FormFolder_InUse", DB)
            Try
                SQLCmd.Parameters.Add("@formFolderId", SqlDbType.Int).Value = formFolderId
                SQLCmd.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                SQLCmd.CommandType = CommandType.StoredProcedure
                DB.Open()
                SQLCmd.ExecuteNonQuery()
            Finally
                DB.Close()
            End Try

            ' ADO.NET fills return-value parameters once ExecuteNonQuery finishes, so reading it
            ' after Close works; CBool maps 0 to False and any other integer, such as 1 or 3, to
            ' True.
            Return CBool(SQLCmd.Parameters("@ReturnResult").Value)
        End Function

#Region " LoadById "
        ''' <summary>
        ''' Returns Nothing when FormFolder_LoadById yields no row, because ObjectData is assigned
        ''' only inside the Read branch; any rows after the first are ignored.
        ''' </summary>
        Public Overrides Function LoadById(formFolderId As Integer) As WFForm.FormFolder
            Dim ObjectData As WFForm.FormFolder
            Dim DR As FormFolderLoadById
            Try
                ' The reader owns the connection through CommandBehavior.CloseConnection, so
                ' closing DR in Finally also closes the connection opened in
                ' FormFolderLoadById_DR.
                DR = New FormFolderLoadById(FormFolderLoadById_DR(formFolderId))
                If DR.Read Then
                    ObjectData = New WFForm.FormFolder(DatabaseProvider)
                    FillProperties(ObjectData, DR)
                End If
            Finally
                ' DR is still Nothing if opening the reader failed, so this check keeps a
                ' NullReferenceException from hiding the original error.
                If Not DR Is Nothing Then DR.Close()
            End Try
            Return ObjectData
        End Function

        ''' <summary>
        ''' Copies one reader row into the folder; the FileStatus column goes to FileStatusId and
        ''' Locked goes to ParentFileIsLocked, while ParentType is cast from its stored integer to
        ''' Enums.NodeType.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As WFForm.FormFolder, ByVal dr As FormFolderLoadById)
            objectData.FormFolderId = dr.FormFolderId
            objectData.FileId = dr.FileId
            objectData.FileStatusId = dr.FileStatus
            objectData.OUId = dr.OUId
            objectData.Name = dr.Name
            objectData.Description = dr.Description
            objectData.Created = dr.Created
            objectData.CreatedBy = dr.CreatedBy
            objectData.CreatedBy_Name = dr.CreatedBy_Name
            ' Each display name costs a separate UserInformation.LoadById call with both the user
            ' id and the stored name, so loading one folder makes two user lookups in addition to
            ' the folder query.
            objectData.CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, dr.CreatedBy_Name).DisplayName
            objectData.LastEdited = dr.LastEdited
            objectData.LastEditedBy = dr.LastEditedBy
            objectData.LastEditedBy_Name = dr.LastEditedBy_Name
            objectData.LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, dr.LastEditedBy_Name).DisplayName
            objectData.ParentId = dr.ParentId
            objectData.ParentType = CType(dr.ParentType, Enums.NodeType)
            objectData.TreeNodeFontString = dr.TreeNodeFont
            objectData.ParentFileIsLocked = dr.Locked
        End Sub

        ''' <summary>
        ''' Opens the connection and leaves it open for the returned reader; the caller must close
        ''' the reader, which then closes the connection because of CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function FormFolderLoadById_DR(formFolderId As Integer) As SqlDataReader
            Dim DB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCmd As New SqlCommand("FormFolder_LoadById", DB)
            SQLCmd.Parameters.Add("@formFolderId", SqlDbType.Int).Value = formFolderId
            SQLCmd.CommandType = CommandType.StoredProcedure
            DB.Open()
            Return SQLCmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#End Region

        Public Overrides Sub Move(moveToId As Integer, moveToNodeType As Enums.NodeType, formFolderId As Integer)
            ' Uses ConnectionStringWithDecupleTimeOut together with a command timeout of 10 * 60 =
            ' 600 seconds, so a long-running FormFolder_Move is not cut off at the usual limits.
            Dim db As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim sqlCmd As New SqlCommand("FormFolder_Move", db) With {.CommandTimeout = 10 * 60}

            sqlCmd.Parameters.Add("@FormFolderId", SqlDbType.Int).Value = formFolderId
            sqlCmd.Parameters.Add("@NewParentId", SqlDbType.Int).Value = moveToId
            ' The node type enum is sent as its integer value.
            sqlCmd.Parameters.Add("@NewParentType", SqlDbType.Int).Value = CInt(moveToNodeType)
            sqlCmd.CommandType = CommandType.StoredProcedure

            Try
                db.Open()
                sqlCmd.ExecuteNonQuery()
            Finally
                db.Close()
            End Try

            ' Runs only after the procedure succeeded, because an exception leaves Move through
            ' the Finally before reaching this line; the usage logged is for the destination
            ' parent, not for the moved folder.
            UsageLists.MostRecentlyUsedBaseItem.LogMoveUsage(DatabaseProvider, moveToNodeType, moveToId)
        End Sub

        ''' <summary>
        ''' Sends the folder's fields to FormFolder_Save and returns the id the procedure hands back
        ''' as its return value; the passed object's FormFolderId is not updated here, so a caller
        ''' that needs the new id must use the result.
        ''' </summary>
        Public Overrides Function Save(formFolder As WFForm.FormFolder) As Integer
            Dim DB As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim SQLCmd As New SqlCommand("FormFolder_Save", DB)

            With SQLCmd.Parameters
                .Add("@formFolderId", SqlDbType.Int).Value = formFolder.FormFolderId
                .Add("@Name", SqlDbType.NVarChar, 255).Value = formFolder.Name
                .Add("@Description", SqlDbType.NVarChar, 255).Value = formFolder.Description
                .Add("@ParentId", SqlDbType.Int).Value = formFolder.ParentId
                .Add("@ParentType", SqlDbType.Int).Value = formFolder.ParentType
                ' The same provider UserId goes into both the creator and the last editor
                ' parameters.
                .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                ' TreeNodeFontString is sent as SQL Xml, so SQL Server rejects a value that is not
                ' well-formed XML.
                .Add("@TreeNodeFont", SqlDbType.Xml).Value = formFolder.TreeNodeFontString
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            SQLCmd.CommandType = CommandType.StoredProcedure
            Try
                DB.Open()
                SQLCmd.ExecuteNonQuery()
            Finally
                DB.Close()
            End Try

            Return CInt(SQLCmd.Parameters("@ReturnId").Value)
        End Function

#Region "LoadById"
        ''' <summary>
        ''' Typed view over the FormFolder_LoadById reader: the underscore fields hold column
        ''' ordinals rather than values, and each property reads its column from the current row
        ''' through GartaNiaDB using that ordinal.
        ''' </summary>
        Private Class FormFolderLoadById
            Inherits Provider.StoredProcedureWrapperBase
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FormFolderId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _CreatedBy_Name As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedBy_Name As Integer
            Private _FileId As Integer
            Private _OUId As Integer
            Private _TreeNodeFont As Integer
            Private _FileStatus As Integer
            Private _Locked As Integer

            ''' <summary>
            ''' Resolves each column position by name once, so the properties avoid repeated name
            ''' lookups; a column the procedure does not return makes this lookup fail.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _FormFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("FormFolderId")
                _ParentId = GartaNiaDB.SQLDataReader.GetOrdinal("ParentId")
                _ParentType = GartaNiaDB.SQLDataReader.GetOrdinal("ParentType")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Description = GartaNiaDB.SQLDataReader.GetOrdinal("Description")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy_Name")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedBy_Name = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy_Name")
                _FileId = GartaNiaDB.SQLDataReader.GetOrdinal("FileId")
                _OUId = GartaNiaDB.SQLDataReader.GetOrdinal("OUId")
                _TreeNodeFont = GartaNiaDB.SQLDataReader.GetOrdinal("TreeNodeFont")
                _FileStatus = GartaNiaDB.SQLDataReader.GetOrdinal("FileStatus")
                _Locked = GartaNiaDB.SQLDataReader.GetOrdinal("Locked")
            End Sub

            Public ReadOnly Property FormFolderId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FormFolderId)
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
            Public ReadOnly Property Name As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property
            Public ReadOnly Property Description As String
                Get
                    Return GartaNiaDB.GetString(_Description)
                End Get
            End Property
            Public ReadOnly Property Created As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_Created)
                End Get
            End Property
            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_CreatedBy_Name)
                End Get
            End Property
            Public ReadOnly Property LastEdited As DateTime
                Get
                    Return GartaNiaDB.GetDateTime(_LastEdited)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy_Name As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedBy_Name)
                End Get
            End Property
            Public ReadOnly Property FileId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileId)
                End Get
            End Property
            Public ReadOnly Property OUId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_OUId)
                End Get
            End Property
            ''' <summary>
            ''' Returned as a string and stored in TreeNodeFontString, the same value Save later
            ''' sends back as Xml.
            ''' </summary>
            Public ReadOnly Property TreeNodeFont As String
                Get
                    Return GartaNiaDB.GetString(_TreeNodeFont)
                End Get
            End Property
            Public ReadOnly Property FileStatus As Integer
                Get
                    Return GartaNiaDB.GetInteger(_FileStatus)
                End Get
            End Property
            ''' <summary>
            ''' Read as a Boolean and copied into ParentFileIsLocked by FillProperties.
            ''' </summary>
            Public ReadOnly Property Locked As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Locked)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
