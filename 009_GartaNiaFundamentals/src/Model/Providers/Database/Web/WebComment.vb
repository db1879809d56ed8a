' Reads and writes web comments in a SQL Server database through stored procedures, as the
' database-backed form of the web comment provider it inherits from. Every public operation builds
' a SqlCommand on a new SqlConnection opened from DatabaseProvider.ConnectionString. Loaders
' return a SqlDataReader opened with CommandBehavior.CloseConnection, so closing the reader also
' releases its connection. Each loader's reader is wrapped in a private helper class that looks up
' column ordinals by name and exposes typed properties, and a matching FillProperties overload
' copies those properties onto a Model.Web.WebComment. Save and CheckUrl read the procedure's
' integer return value through a ReturnValue parameter, and Save stamps the creator, editor and
' deletion audit fields from the current user.
Imports GartaNia.Fundamentals.Functions
Imports Microsoft.Data

Namespace Model.Providers.Database.Web
    ''' <summary>
    ''' Each public member overrides the inherited web comment provider and maps one call onto
    ''' exactly one stored procedure, with no caching or state kept between calls beyond the
    ''' provider reference.
    ''' </summary>
    Public Class WebComment
        Inherits Model.Providers.Web.WebComment

        ''' <summary>
        ''' The provider goes to the base class, which exposes it as Provider; every database call
        ''' below reaches it again through DatabaseProvider, so the object passed here must be a
        ''' database provider for any of them to work.
        ''' </summary>
        Sub New(ByVal provider As Model.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Typed access to the connection string, current user and user id that every command in
        ''' this class needs.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
            Get
                ' CType throws InvalidCastException when the provider given to the constructor is
                ' not a Model.Providers.Database.Provider, so a wrong provider type fails on the
                ' first database call rather than at construction.
                Return CType(Provider, Model.Providers.Database.Provider)
            End Get
        End Property

#Region " WebCommentLoadById "

        ''' <summary>
        ''' Returns Nothing when no row matches, because comment is only assigned after the first
        ''' Read succeeds; when the procedure returns several rows only the first is used and the
        ''' rest are left unread.
        ''' </summary>
        Public Overrides Function LoadById(ByVal WebCommentId As Integer) As Model.Web.WebComment
            Dim comment As Model.Web.WebComment

            ' Both resources are disposed in reverse order at End Using: the wrapper first, then
            ' the reader, whose closing also closes the connection opened in WebCommentLoadById_DR
            ' through CommandBehavior.CloseConnection.
            Using reader As SqlClient.SqlDataReader = WebCommentLoadById_DR(WebCommentId), dr As New WebCommentLoadById(reader)
                If dr.Read Then
                    ' Built with New, while the list loaders use the Create factory; either way
                    ' the model keeps the database provider for its own later calls.
                    comment = New Model.Web.WebComment(DatabaseProvider)
                    FillProperties(comment, dr)
                End If
            End Using

            ' comment holds either the filled model or Nothing, the VB default for an object
            ' variable that was never assigned.
            Return comment
        End Function

        ''' <summary>
        ''' Opens its own connection and hands ownership of it to the returned reader, so the caller
        ''' must close or dispose that reader to release the connection.
        ''' </summary>
        Private Function WebCommentLoadById_DR(ByVal WebCommentId As Integer) As SqlClient.SqlDataReader

            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadById", c)
            cmd.CommandType = CommandType.StoredProcedure
            ' The parameter name must match the one WebComment_LoadById declares; SqlDbType.Int
            ' sends the id as a 32-bit integer.
            cmd.Parameters.Add("@WebCommentId", SqlDbType.Int).Value = WebCommentId
            ' The connection has to be open before ExecuteReader, and from here on something must
            ' close it on every path.
            c.Open()

            Try
                ' CloseConnection ties the connection's lifetime to the reader, which is why the
                ' method can return without closing c itself.
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' If ExecuteReader throws, no reader exists to own the connection, so it is closed
                ' here before the same exception is rethrown with its original stack.
                c.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' One FillProperties overload exists per wrapper type and the compiler picks it from the
        ''' declared type of dr; Shadows hides any base member of the same name. This one copies the
        ''' sixteen columns common to every loader onto the model.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadById)
            ' The id copied here is what Save later sends back, so a loaded comment saved again
            ' updates the existing row instead of counting as new.
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ' CreatedBy and CreatedByName must survive the load, because Save sends them back
            ' unchanged for any comment whose id is not 0.
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ' The deletion flag and its audit fields are copied exactly as stored; nothing in this
            ' class filters deleted rows out of any result.
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
        End Sub

#End Region

#Region " WebCommentDelete "

        ''' <summary>
        ''' Runs WebComment_Delete for one id and reads no result; what removal means in the
        ''' database, and what happens for an unknown id, is decided by the procedure.
        ''' </summary>
        Public Overrides Sub Delete(ByVal WebCommentId As Integer)
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_Delete", c)
            cmd.Parameters.Add("@WebCommentId", SqlDbType.Int).Value = WebCommentId
            ' Setting CommandType after the parameters is fine; it only has to be set before the
            ' command executes.
            cmd.CommandType = System.Data.CommandType.StoredProcedure
            c.Open()
            Try
                ' ExecuteNonQuery returns an affected-row count, which is discarded here, so the
                ' caller cannot tell whether any row was touched.
                cmd.ExecuteNonQuery()
            Finally
                ' Finally closes the connection whether the procedure succeeds or raises an error,
                ' and any SqlException still reaches the caller.
                c.Close()
            End Try
        End Sub

#End Region

#Region " WebCommentSave "

        ''' <summary>
        ''' Inserts or updates one comment through WebComment_Save and returns the id the procedure
        ''' reports. A WebCommentId of 0 marks a new comment and decides most audit values below;
        ''' skipLastEdited blanks the edit audit fields, and Deleted decides whether deletion is
        ''' stamped now. The returned id is also written back into webComment.
        ''' </summary>
        Public Overrides Function Save(webComment As Model.Web.WebComment, skipLastEdited As Boolean) As Integer
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_Save", c)
            ' Falls back to an empty string when CurrentUser is Nothing, so the name parameters
            ' receive '' rather than DBNull or a null reference error.
            Dim userName As String = If(DatabaseProvider.CurrentUser IsNot Nothing, DatabaseProvider.CurrentUser.UserName, "")

            With cmd.Parameters
                ' Sent as is, so 0 reaches the procedure for a new comment and the real id for an
                ' existing one.
                .Add("@WebCommentId", SqlDbType.Int).Value = webComment.WebCommentId
                .Add("@ParentId", SqlDbType.Int).Value = webComment.ParentId
                .Add("@ParentType", SqlDbType.Int).Value = webComment.ParentType
                ' The declared size of 255 caps what ADO.NET sends for this variable-length
                ' parameter, so a longer subject reaches the procedure shortened to that length.
                .Add("@Subject", SqlDbType.NVarChar, 255).Value = webComment.Subject
                .Add("@Url", SqlDbType.NVarChar, 255).Value = webComment.Url
                ' No size is given, so ADO.NET derives it from the value and long comment text is
                ' not cut at a fixed length.
                .Add("@Text", SqlDbType.NVarChar).Value = webComment.Text
                ' A new comment (id 0) is attributed to the current user; an existing one sends
                ' back its stored creator, e.g. comment 42 created by user 7 keeps CreatedBy 7
                ' even when user 9 saves it.
                .Add("@CreatedBy", SqlDbType.Int).Value = If(webComment.WebCommentId = 0, DatabaseProvider.UserId, webComment.CreatedBy)
                ' Mirrors CreatedBy: the current user's name for id 0, otherwise the name loaded
                ' with the comment, which also keeps an existing creator name when no user is
                ' current.
                .Add("@CreatedByName", SqlDbType.NVarChar, 50).Value = If(webComment.WebCommentId = 0, userName, webComment.CreatedByName)
                ' When skipLastEdited is True the three edit audit parameters are sent as DBNull,
                ' 0 and '' instead of being stamped, so a save of that kind carries no editor
                ' information.
                If Not skipLastEdited Then
                    ' A new comment passes its own LastEditedDate through the helper, while an
                    ' existing one is stamped with the current UTC time, so saving comment 42
                    ' records the moment of that save as its last edit.
                    .Add("@LastEditedDate", SqlDbType.DateTime).Value = If(webComment.WebCommentId = 0,
                                                                            DateTime.GetSqlDateOrDBNull(webComment.LastEditedDate),
                                                                            Date.UtcNow)
                    ' Existing comments record the current user id as editor; a new comment sends
                    ' whatever LastEditedBy the object already holds.
                    .Add("@LastEditedBy", SqlDbType.Int).Value = If(webComment.WebCommentId = 0, webComment.LastEditedBy, DatabaseProvider.UserId)
                    ' A new comment sends an empty editor name; an existing one sends the current
                    ' user's name, or '' when CurrentUser is Nothing.
                    .Add("@LastEditedByName", SqlDbType.NVarChar, 50).Value = If(webComment.WebCommentId = 0, "", userName)
                Else
                    ' DBNull is sent for the date, while the editor id and name use 0 and ''
                    ' rather than DBNull.
                    .Add("@LastEditedDate", SqlDbType.DateTime).Value = DBNull.Value
                    .Add("@LastEditedBy", SqlDbType.Int).Value = 0
                    .Add("@LastEditedByName", SqlDbType.NVarChar, 50).Value = ""
                End If
                ' Sent as a Bit, matching the GetBoolean reads used when comments are loaded.
                .Add("@Deleted", SqlDbType.Bit).Value = webComment.Deleted
                ' When Deleted is True the deletion is stamped with the current UTC time;
                ' otherwise the object's DeletedDate is passed through the helper. Saving a
                ' comment that is already marked deleted therefore stamps DeletedDate again on
                ' every save.
                .Add("@DeletedDate", SqlDbType.DateTime).Value = If(webComment.Deleted, Date.UtcNow, DateTime.GetSqlDateOrDBNull(webComment.DeletedDate))
                ' Deleted comments are attributed to the current user id; otherwise the DeletedBy
                ' value the object holds is sent back.
                .Add("@DeletedBy", SqlDbType.Int).Value = If(webComment.Deleted, DatabaseProvider.UserId, webComment.DeletedBy)
                ' The deleting user's name is sent only while Deleted is True; an undeleted
                ' comment always sends '', whatever name it held before.
                .Add("@DeletedByName", SqlDbType.NVarChar, 50).Value = If(webComment.Deleted, userName, "")
                ' Receives the integer the procedure RETURNs, which becomes the saved comment's
                ' id; SQL Server return values are always integers.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            ' Required so ADO.NET calls WebComment_Save by name with the parameters above instead
            ' of running the name as SQL text.
            cmd.CommandType = CommandType.StoredProcedure
            c.Open()
            Try
                ' The return value parameter is filled once execution completes, which is why it
                ' is read only after this call.
                cmd.ExecuteNonQuery()
            Finally
                ' Finally closes the connection even when the procedure raises an error; in that
                ' case the id below is never read and the exception reaches the caller.
                c.Close()
            End Try

            ' Writing the id back lets the caller of a new comment (id 0) see its database id on
            ' the same object without reloading, and that same value is returned below.
            webComment.WebCommentId = CInt(cmd.Parameters("@ReturnId").Value)
            ' Close has already run in the Finally block; Dispose here releases the connection
            ' object itself.
            c.Dispose()

            Return webComment.WebCommentId
        End Function

#End Region

#Region " WebCommentLoadAll "

        ''' <summary>
        ''' Returns an empty list, never Nothing, when the procedure yields no rows; each row
        ''' becomes a new comment appended in the order the reader delivers them.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal webSiteId As Integer) As GartaNiaObjectList(Of Model.Web.WebComment)
            ' The list is created before any database work, so a failure while reading throws
            ' instead of returning a partial list.
            Dim cc As New GartaNiaObjectList(Of Model.Web.WebComment)

            ' The reader from WebCommentLoadAll_DR goes straight into the wrapper; End Using
            ' disposes the wrapper, and the connection follows the reader's closing through
            ' CloseConnection.
            Using dr As New WebCommentLoadAll(WebCommentLoadAll_DR(webSiteId))
                While dr.Read
                    Dim comment As GartaNia.Fundamentals.Model.Web.WebComment
                    ' A fresh model per row, so no state carries over from one comment to the
                    ' next.
                    comment = Model.Web.WebComment.Create(DatabaseProvider)
                    FillProperties(comment, dr)
                    cc.Add(comment)
                End While
            End Using
            Return cc
        End Function

        ''' <summary>
        ''' Opens its own connection and passes ownership of it to the returned reader through
        ''' CommandBehavior.CloseConnection.
        ''' </summary>
        Private Function WebCommentLoadAll_DR(ByVal webSiteId As Integer) As SqlClient.SqlDataReader
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadAll", c)
            cmd.CommandType = CommandType.StoredProcedure
            ' The only filter is the web site id; the rows themselves carry no site column in the
            ' wrapper below.
            cmd.Parameters.Add("@WebSiteId", SqlDbType.Int).Value = webSiteId
            c.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same sixteen-column mapping as the single-comment loader, selected for the LoadAll
        ''' wrapper by its type.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadAll)
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
        End Sub

#End Region

#Region " WebCommentLoadBranchById "

        ''' <summary>
        ''' Loads a list of comments for one parent id and parent type, as chosen by
        ''' WebComment_LoadBranchById, with the extra per-row columns only the branch procedures
        ''' return. An empty result gives an empty list.
        ''' </summary>
        Public Overrides Function LoadBranchById(webCommentParentId As Integer, webCommentParentType As Integer) As GartaNiaObjectList(Of Model.Web.WebComment)
            Dim cc As New GartaNiaObjectList(Of Model.Web.WebComment)

            ' The reader is wrapped immediately, and each row is read through the wrapper's typed
            ' properties until Read returns False.
            Using dr As New WebCommentLoadBranchById(WebCommentLoadBranchById_DR(webCommentParentId, webCommentParentType))
                While dr.Read
                    Dim comment As GartaNia.Fundamentals.Model.Web.WebComment
                    comment = Model.Web.WebComment.Create(DatabaseProvider)
                    FillProperties(comment, dr)
                    cc.Add(comment)
                End While
            End Using
            Return cc
        End Function

        ''' <summary>
        ''' Sends the parent keys plus the current user id, so the rows returned can differ between
        ''' users asking about the same parent.
        ''' </summary>
        Private Function WebCommentLoadBranchById_DR(webCommentParentId As Integer, webCommentParentType As Integer) As SqlClient.SqlDataReader
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadBranchById", c)
            cmd.CommandType = CommandType.StoredProcedure
            ' These two parameter names start lower-case, unlike the others in this class, and
            ' must match the procedure's declared names.
            cmd.Parameters.Add("@webCommentParentId", SqlDbType.Int).Value = webCommentParentId
            cmd.Parameters.Add("@webCommentParentType", SqlDbType.Int).Value = webCommentParentType
            ' Only the branch loaders send DatabaseProvider.UserId along with their filter values.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            c.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Besides the common columns, copies HasAttachments, Level, SqlServerUtcDate and
        ''' VisitStatus, which only the branch wrappers expose.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadBranchById)
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
            ObjectData.HasAttachments = dr.HasAttachments
            ' Level is copied as the integer the procedure returns; no nesting or ordering is
            ' computed in this class, and the list keeps the order of the rows.
            ObjectData.Level = dr.Level
            ObjectData.SqlServerUtcDate = dr.SqlServerUtcDate
            ' Arrives already converted to the VisitStatus enum by the wrapper property.
            ObjectData.VisitStatus = dr.VisitStatus
        End Sub

#End Region

#Region " WebCommentLoadBranchByIds "

        ''' <summary>
        ''' parentIds is one string passed as is to the procedure, so its format is whatever
        ''' WebComment_LoadBranchByIds parses; webCommentCountToLoad is also passed through without
        ''' any check here.
        ''' </summary>
        Public Overrides Function LoadBranchByIds(parentIds As String, parentType As Integer, webCommentCountToLoad As Integer) As GartaNiaObjectList(Of Model.Web.WebComment)
            Dim cc As New GartaNiaObjectList(Of Model.Web.WebComment)

            Using dr As New WebCommentLoadBranchByIds(WebCommentLoadBranchByIds_DR(parentIds, parentType, webCommentCountToLoad))
                While dr.Read
                    Dim comment As GartaNia.Fundamentals.Model.Web.WebComment
                    comment = Model.Web.WebComment.Create(DatabaseProvider)
                    FillProperties(comment, dr)
                    cc.Add(comment)
                End While
            End Using
            Return cc
        End Function

        ''' <summary>
        ''' Same connection handling as the other loaders, with four inputs including the current
        ''' user id.
        ''' </summary>
        Private Function WebCommentLoadBranchByIds_DR(parentIds As String, parentType As Integer, webCommentCountToLoad As Integer) As SqlClient.SqlDataReader
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadBranchByIds", c)
            cmd.CommandType = CommandType.StoredProcedure
            ' NVarChar without a size, so a long list of ids is sent whole instead of being cut at
            ' a fixed length.
            cmd.Parameters.Add("@ParentIds", SqlDbType.NVarChar).Value = parentIds
            cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            ' Passed unchanged, so a zero or negative count has whatever meaning the procedure
            ' gives it.
            cmd.Parameters.Add("@WebCommentCountToLoad", SqlDbType.Int).Value = webCommentCountToLoad
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            c.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' The branch mapping plus DocumentId, which only this procedure's rows carry.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadBranchByIds)
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
            ObjectData.HasAttachments = dr.HasAttachments
            ObjectData.Level = dr.Level
            ' DocumentId is the one column this loader reads that no other loader in this class
            ' does.
            ObjectData.DocumentId = dr.DocumentId
            ObjectData.SqlServerUtcDate = dr.SqlServerUtcDate
            ObjectData.VisitStatus = dr.VisitStatus
        End Sub

#End Region

#Region " WebCommentLoadByParentId "

        ''' <summary>
        ''' Lists the comments the procedure returns for one parent id and parent type, with only
        ''' the common columns; no user id is sent, so the result does not depend on the current
        ''' user.
        ''' </summary>
        Public Overrides Function LoadByParentId(parentId As Integer, parentType As Integer) As GartaNiaObjectList(Of Model.Web.WebComment)
            Dim cc As New GartaNiaObjectList(Of Model.Web.WebComment)

            Using dr As New WebCommentLoadByParentId(WebCommentLoadByParentId_DR(parentId, parentType))
                While dr.Read
                    Dim comment As GartaNia.Fundamentals.Model.Web.WebComment
                    comment = Model.Web.WebComment.Create(DatabaseProvider)
                    FillProperties(comment, dr)
                    cc.Add(comment)
                End While
            End Using
            Return cc
        End Function

        ''' <summary>
        ''' Opens its own connection and gives it to the returned reader; the parent keys are the
        ''' only inputs.
        ''' </summary>
        Private Function WebCommentLoadByParentId_DR(parentId As Integer, parentType As Integer) As SqlClient.SqlDataReader
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadByParentId", c)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@ParentId", SqlDbType.Int).Value = parentId
            cmd.Parameters.Add("@ParentType", SqlDbType.Int).Value = parentType
            c.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same sixteen-column mapping, selected for the LoadByParentId wrapper by its type.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadByParentId)
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
        End Sub

#End Region

#Region " WebCommentLoadByUrl "

        ''' <summary>
        ''' Returns Nothing when no row matches the url, as comment is only assigned after a
        ''' successful Read; only the first row is used when more than one is returned.
        ''' </summary>
        Public Overrides Function LoadByUrl(url As String) As Model.Web.WebComment
            Dim comment As Model.Web.WebComment

            ' Unlike LoadById, only the wrapper is in the Using block; the reader goes straight
            ' into it and closes its connection through CloseConnection.
            Using dr As New WebCommentLoadByUrl(WebCommentLoadByUrl_DR(url))
                If dr.Read Then
                    comment = New Model.Web.WebComment(DatabaseProvider)
                    FillProperties(comment, dr)
                End If
            End Using

            ' Either the filled model or Nothing, the default of an unassigned object variable.
            Return comment
        End Function

        Private Function WebCommentLoadByUrl_DR(url As String) As SqlClient.SqlDataReader
            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_LoadByUrl", c)
            cmd.CommandType = CommandType.StoredProcedure
            ' No size is set here, unlike the 255-character @url in CheckUrl, so ADO.NET sizes it
            ' from the value.
            cmd.Parameters.Add("@url", SqlDbType.NVarChar).Value = url
            c.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same sixteen-column mapping, selected for the LoadByUrl wrapper by its type.
        ''' </summary>
        Private Shadows Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Web.WebComment, ByVal dr As WebCommentLoadByUrl)
            ObjectData.WebCommentId = dr.WebCommentId
            ObjectData.ParentId = dr.ParentId
            ObjectData.ParentType = dr.ParentType
            ObjectData.Subject = dr.Subject
            ObjectData.Text = dr.Text
            ObjectData.Url = dr.Url
            ObjectData.CreatedDate = dr.CreatedDate
            ObjectData.CreatedBy = dr.CreatedBy
            ObjectData.CreatedByName = dr.CreatedByName
            ObjectData.LastEditedDate = dr.LastEditedDate
            ObjectData.LastEditedBy = dr.LastEditedBy
            ObjectData.LastEditedByName = dr.LastEditedByName
            ObjectData.Deleted = dr.Deleted
            ObjectData.DeletedDate = dr.DeletedDate
            ObjectData.DeletedBy = dr.DeletedBy
            ObjectData.DeletedByName = dr.DeletedByName
        End Sub

#End Region

#Region " CheckUrl "

        ''' <summary>
        ''' Asks WebComment_CheckUrl about a url for the comment with the given id. The procedure's
        ''' integer return value is converted with CBool, so 0 gives False and any other value, such
        ''' as 1 or -1, gives True.
        ''' </summary>
        Public Overrides Function CheckUrl(id As Integer, url As String) As Boolean
            Dim isOK As Boolean

            Dim c As New SqlClient.SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlClient.SqlCommand("WebComment_CheckUrl", c)

            With cmd.Parameters
                ' The comment id travels with the url, so the check can treat the comment's own
                ' current url differently from another comment's.
                .Add("@id", SqlDbType.Int).Value = id
                ' Sized 255 like @Url in Save, so a longer url is checked in the same shortened
                ' form that Save would store.
                .Add("@url", SqlDbType.NVarChar, 255).Value = url
                ' The procedure's RETURN value carries the answer; no result set is read.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With

            cmd.CommandType = CommandType.StoredProcedure
            c.Open()
            cmd.ExecuteNonQuery()
            c.Close()

            ' The return value is read after Close, since return parameters stay filled on the
            ' command once it has finished.
            isOK = CBool(cmd.Parameters("@ReturnId").Value)
            c.Dispose()

            ' A thrown SqlException never reaches this point, so callers see either the Boolean or
            ' the exception, never a default False from a failed call.
            Return isOK
        End Function

#End Region

#Region "Helper Classes"

        ''' <summary>
        ''' Typed view over the WebComment_LoadById reader: the Integer fields hold column
        ''' positions, not values, and each property reads the current row at its stored position
        ''' through GartaNiaDB.
        ''' </summary>
        Private Class WebCommentLoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Ordinal of the WebCommentId column; like every field below it is set by GetOrdinal
            ''' and stays fixed for the reader's lifetime.
            ''' </summary>
            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer

            ''' <summary>
            ''' The reader is handed to the base wrapper, which the properties reach as
            ''' SQLDataReader and through GartaNiaDB.
            ''' </summary>
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves every column position by name once, so reading each row uses positions
            ''' instead of names; SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the
            ''' procedure stops returning any of these columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
            End Sub
            ''' <summary>
            ''' Each property reads the row the wrapper's Read last moved to, so it is only
            ''' meaningful after Read returned True.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            ''' <summary>
            ''' Subject, Text and Url are read as strings; how a database NULL comes back is decided
            ''' inside GartaNiaDB.GetString.
            ''' </summary>
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            ''' <summary>
            ''' Dates are read through GetDateTime as Date values, and the same helper serves the
            ''' edit and deletion dates below.
            ''' </summary>
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for the WebComment_LoadAll reader with the same sixteen common columns and
        ''' ordinal handling as the single-comment wrapper.
        ''' </summary>
        Private Class WebCommentLoadAll
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' Column position of WebCommentId in this procedure's result; the positions may differ
            ''' from other procedures since each is looked up by name.
            ''' </summary>
            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer

            ''' <summary>
            ''' Takes the reader returned by WebCommentLoadAll_DR and passes it to the base wrapper.
            ''' </summary>
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' A missing or renamed column in WebComment_LoadAll makes this lookup throw before any
            ''' row is mapped.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
            End Sub
            ''' <summary>
            ''' Valid only while the wrapper sits on a row, which LoadAll ensures by reading it
            ''' inside the While dr.Read loop.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            ''' <summary>
            ''' The Bit column becomes a Boolean through GetBoolean.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            ''' <summary>
            ''' Last of the common columns; this wrapper exposes no branch-only columns.
            ''' </summary>
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for WebComment_LoadBranchById: the sixteen common columns plus four more, twenty
        ''' in all, each resolved by name.
        ''' </summary>
        Private Class WebCommentLoadBranchById
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer
            ''' <summary>
            ''' HasAttachments, Level, SqlServerUtcDate and VisitStatus positions, present only in
            ''' the two branch wrappers.
            ''' </summary>
            Private _HasAttachments As Integer
            Private _Level As Integer
            Private _SqlServerUtcDate As Integer
            Private _VisitStatus As Integer

            ''' <summary>
            ''' Receives the reader from WebCommentLoadBranchById_DR; the reader must carry the four
            ''' extra columns as well as the common ones.
            ''' </summary>
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Looks up all twenty columns; if the procedure drops any extra column, this throws
            ''' and LoadBranchById returns nothing.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
                ' The four lookups below are the only difference from the common ordinal set.
                _HasAttachments = SQLDataReader.GetOrdinal("HasAttachments")
                _Level = SQLDataReader.GetOrdinal("Level")
                _SqlServerUtcDate = SQLDataReader.GetOrdinal("SqlServerUtcDate")
                _VisitStatus = SQLDataReader.GetOrdinal("VisitStatus")
            End Sub

            ''' <summary>
            ''' Valid only after Read returned True, which LoadBranchById checks before mapping each
            ''' row.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
            ''' <summary>
            ''' Read through GetBoolean, so the column is expected to hold a bit or other
            ''' Boolean-convertible value.
            ''' </summary>
            Public ReadOnly Property HasAttachments() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachments)
                End Get
            End Property
            ''' <summary>
            ''' Read as an integer through the same helper as the ids.
            ''' </summary>
            Public ReadOnly Property Level() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Level)
                End Get
            End Property
            ''' <summary>
            ''' Read as a Date from the row like the other dates, not taken from the local clock.
            ''' </summary>
            Public ReadOnly Property SqlServerUtcDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_SqlServerUtcDate)
                End Get
            End Property
            ''' <summary>
            ''' The integer column is cast straight to the VisitStatus enum; CType does not check
            ''' that the number is a defined member, so an unknown code passes through as that
            ''' number.
            ''' </summary>
            Public ReadOnly Property VisitStatus() As Model.Web.VisitStatus
                Get
                    Return CType(GartaNiaDB.GetInteger(_VisitStatus), Model.Web.VisitStatus)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for WebComment_LoadBranchByIds: the branch columns plus DocumentId, twenty-one
        ''' columns in all.
        ''' </summary>
        Private Class WebCommentLoadBranchByIds
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer
            Private _HasAttachments As Integer
            Private _Level As Integer
            ''' <summary>
            ''' Position of DocumentId, which only this wrapper reads.
            ''' </summary>
            Private _DocumentId As Integer
            Private _SqlServerUtcDate As Integer
            Private _VisitStatus As Integer

            ''' <summary>
            ''' Takes the reader from WebCommentLoadBranchByIds_DR and passes it to the base
            ''' wrapper.
            ''' </summary>
            Sub New(dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves all twenty-one positions; a result set without DocumentId makes this lookup
            ''' throw.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
                _HasAttachments = SQLDataReader.GetOrdinal("HasAttachments")
                _Level = SQLDataReader.GetOrdinal("Level")
                ' The one lookup that sets this wrapper apart from the single-parent branch
                ' wrapper.
                _DocumentId = SQLDataReader.GetOrdinal("DocumentId")
                _SqlServerUtcDate = SQLDataReader.GetOrdinal("SqlServerUtcDate")
                _VisitStatus = SQLDataReader.GetOrdinal("VisitStatus")
            End Sub

            ''' <summary>
            ''' Valid only on a current row, which the While dr.Read loop in LoadBranchByIds
            ''' guarantees.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
            ''' <summary>
            ''' Same Boolean read as in the other branch wrapper.
            ''' </summary>
            Public ReadOnly Property HasAttachments() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasAttachments)
                End Get
            End Property
            Public ReadOnly Property Level() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Level)
                End Get
            End Property
            ''' <summary>
            ''' Read as an integer through GetInteger like the other ids.
            ''' </summary>
            Public ReadOnly Property DocumentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DocumentId)
                End Get
            End Property
            Public ReadOnly Property SqlServerUtcDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_SqlServerUtcDate)
                End Get
            End Property
            ''' <summary>
            ''' Cast to VisitStatus without checking that the value is a defined member, the same as
            ''' in the other branch wrapper.
            ''' </summary>
            Public ReadOnly Property VisitStatus() As Model.Web.VisitStatus
                Get
                    Return CType(GartaNiaDB.GetInteger(_VisitStatus), Model.Web.VisitStatus)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for the WebComment_LoadByParentId reader with only the sixteen common columns.
        ''' </summary>
        Private Class WebCommentLoadByParentId
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer

            ''' <summary>
            ''' Receives the reader from WebCommentLoadByParentId_DR and passes it to the base
            ''' wrapper.
            ''' </summary>
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Name-based lookups keep this wrapper independent of the column order the procedure
            ''' returns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
            End Sub
            ''' <summary>
            ''' Valid only after Read returned True, as checked by the loop in LoadByParentId.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            ''' <summary>
            ''' The Bit column becomes a Boolean through GetBoolean.
            ''' </summary>
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Wrapper for the WebComment_LoadByUrl reader, exposing the same sixteen common columns.
        ''' </summary>
        Private Class WebCommentLoadByUrl
            Inherits Provider.StoredProcedureWrapperBase

            Private _WebCommentId As Integer
            Private _ParentId As Integer
            Private _ParentType As Integer
            Private _Subject As Integer
            Private _Text As Integer
            Private _Url As Integer
            Private _CreatedDate As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _LastEditedDate As Integer
            Private _LastEditedBy As Integer
            Private _LastEditedByName As Integer
            Private _Deleted As Integer
            Private _DeletedDate As Integer
            Private _DeletedBy As Integer
            Private _DeletedByName As Integer

            ''' <summary>
            ''' Receives the reader from WebCommentLoadByUrl_DR and passes it to the base wrapper.
            ''' </summary>
            Sub New(ByVal dataReader As SqlClient.SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves the common columns by name; a procedure that omits any of them makes
            ''' LoadByUrl throw instead of returning Nothing.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _WebCommentId = SQLDataReader.GetOrdinal("WebCommentId")
                _ParentId = SQLDataReader.GetOrdinal("ParentId")
                _ParentType = SQLDataReader.GetOrdinal("ParentType")
                _Subject = SQLDataReader.GetOrdinal("Subject")
                _Text = SQLDataReader.GetOrdinal("Text")
                _Url = SQLDataReader.GetOrdinal("Url")
                _CreatedDate = SQLDataReader.GetOrdinal("CreatedDate")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _LastEditedDate = SQLDataReader.GetOrdinal("LastEditedDate")
                _LastEditedBy = SQLDataReader.GetOrdinal("LastEditedBy")
                _LastEditedByName = SQLDataReader.GetOrdinal("LastEditedByName")
                _Deleted = SQLDataReader.GetOrdinal("Deleted")
                _DeletedDate = SQLDataReader.GetOrdinal("DeletedDate")
                _DeletedBy = SQLDataReader.GetOrdinal("DeletedBy")
                _DeletedByName = SQLDataReader.GetOrdinal("DeletedByName")
            End Sub
            ''' <summary>
            ''' Read only after the single successful Read in LoadByUrl, so it always reflects the
            ''' first matching row.
            ''' </summary>
            Public ReadOnly Property WebCommentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_WebCommentId)
                End Get
            End Property
            Public ReadOnly Property ParentId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentId)
                End Get
            End Property
            Public ReadOnly Property ParentType() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ParentType)
                End Get
            End Property
            Public ReadOnly Property Subject() As String
                Get
                    Return GartaNiaDB.GetString(_Subject)
                End Get
            End Property
            Public ReadOnly Property Text() As String
                Get
                    Return GartaNiaDB.GetString(_Text)
                End Get
            End Property
            Public ReadOnly Property Url() As String
                Get
                    Return GartaNiaDB.GetString(_Url)
                End Get
            End Property
            Public ReadOnly Property CreatedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_CreatedDate)
                End Get
            End Property
            Public ReadOnly Property CreatedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_CreatedBy)
                End Get
            End Property
            Public ReadOnly Property CreatedByName() As String
                Get
                    Return GartaNiaDB.GetString(_CreatedByName)
                End Get
            End Property
            Public ReadOnly Property LastEditedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_LastEditedDate)
                End Get
            End Property
            Public ReadOnly Property LastEditedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_LastEditedBy)
                End Get
            End Property
            Public ReadOnly Property LastEditedByName() As String
                Get
                    Return GartaNiaDB.GetString(_LastEditedByName)
                End Get
            End Property
            Public ReadOnly Property Deleted() As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_Deleted)
                End Get
            End Property
            Public ReadOnly Property DeletedDate() As Date
                Get
                    Return GartaNiaDB.GetDateTime(_DeletedDate)
                End Get
            End Property
            Public ReadOnly Property DeletedBy() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_DeletedBy)
                End Get
            End Property
            ''' <summary>
            ''' Last common column; like every property here it reads the current row through
            ''' GartaNiaDB at the position found in GetOrdinal.
            ''' </summary>
            Public ReadOnly Property DeletedByName() As String
                Get
                    Return GartaNiaDB.GetString(_DeletedByName)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
