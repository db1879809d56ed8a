' Persists and reads web subscribed actions through SQL Server stored procedures, mapping
' parameters and result columns to and from Fundamentals.Model.Web.WebSubscribedAction objects.
' Save and Delete each open their own connection per call. The two load paths get a SqlDataReader
' from a private _DR helper, wrap it in a nested class that resolves column positions by name, and
' copy each row into a model object through a matching FillProperties overload. Those readers are
' opened with CommandBehavior.CloseConnection, so each connection stays open until the load method
' closes the wrapper in its Finally block. Only LoadAvailable's result set carries the joined
' subscription and website columns.
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database.Web
Public Class WebSubscribedAction
    Inherits Providers.Web.WebSubscribedAction
    Sub New(ByVal provider As Provider)
        MyBase.New(provider)
    End Sub

    ''' <summary>
    ''' Narrows the base Provider to the database provider, which supplies the connection string and
    ''' the current UserId; if this object was built with any other Provider type, the CType throws
    ''' InvalidCastException.
    ''' </summary>
    Private ReadOnly Property DatabaseProvider() As Database.Provider
        Get
            Return CType(Me.Provider, Database.Provider)
        End Get
    End Property


    ''' <summary>
    ''' Sends the object's fields to WebSubscribedAction_Save and takes the procedure's integer
    ''' return value as the record id, writing it back onto the passed object as well as returning
    ''' it. CreatedBy comes from the provider's current user rather than from the object, and
    ''' Created is not sent.
    ''' </summary>
    Public Overrides Function Save(ByVal WebSubscribedAction As Fundamentals.Model.Web.WebSubscribedAction) As Integer

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebSubscribedAction_Save", connection)
        With command.Parameters
            .Add("@SubscribedActionId", SqlDbType.Int).Value = WebSubscribedAction.SubscribedActionId
            ' The enum goes to the database as its underlying integer, and both reader classes
            ' cast that integer back to ActionType.
            .Add("@Type", SqlDbType.Int).Value = CInt(WebSubscribedAction.Type)
            .Add("@WebCommentId", SqlDbType.Int).Value = WebSubscribedAction.WebCommentId
            .Add("@DocumentId", SqlDbType.Int).Value = WebSubscribedAction.DocumentId
            .Add("@StreamFolderId", SqlDbType.Int).Value = WebSubscribedAction.StreamFolderId
            .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
            .Add("@WebSiteId", SqlDbType.Int).Value = WebSubscribedAction.WebSiteId
            ' Receives the procedure's RETURN status, which becomes the saved id below.
            .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
        End With
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            ' Runs even if Open or ExecuteNonQuery throws, so a failed save still releases the
            ' connection before the exception propagates.
            connection.Close()
            connection.Dispose()
        End Try
        ' Return-value parameters are filled once ExecuteNonQuery completes, so reading this one
        ' after the connection is closed works; if execution threw, this line is never reached and
        ' the object keeps its old id.
        WebSubscribedAction.SubscribedActionId = CInt(command.Parameters("@ReturnId").Value)
        Return WebSubscribedAction.SubscribedActionId

    End Function
    ''' <summary>
    ''' Returns Nothing when the procedure yields no row, and uses only the first row when there are
    ''' several. The object is built with New, whereas LoadAvailable uses the Create factory.
    ''' </summary>
    Public Overrides Function LoadById(ByVal WebSubscribedActionId As Integer) As Fundamentals.Model.Web.WebSubscribedAction

        Dim dr As WebSubscribedActionLoadById = Nothing
        Try
            ' The _DR helper has already opened the connection, and the Finally below, by closing
            ' the wrapper, is the only place this method releases the reader.
            dr = New WebSubscribedActionLoadById(WebSubscribedActionLoadById_DR(WebSubscribedActionId))
            If dr.Read Then
                Dim WebSubscribedAction As New Fundamentals.Model.Web.WebSubscribedAction(DatabaseProvider)
                FillProperties(WebSubscribedAction, dr)
                ' Returning from inside Try still runs the Finally, so the reader is closed before
                ' the caller receives the object.
                Return WebSubscribedAction
            End If
        Finally
            ' dr is still Nothing if the helper or the wrapper constructor threw, and the guard
            ' keeps a NullReferenceException from replacing that original error.
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return Nothing

    End Function
    ''' <summary>
    ''' Copies the columns of the single-row result. WebSiteId, the subscription and the website
    ''' details are not in this result set, so they keep whatever the constructor set.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebSubscribedAction, ByVal dr As WebSubscribedActionLoadById)
        ObjectData.SubscribedActionId = dr.SubscribedActionId
        ObjectData.Type = dr.Type
        ObjectData.WebCommentId = dr.WebCommentId
        ObjectData.DocumentId = dr.DocumentId
        ObjectData.StreamFolderId = dr.StreamFolderId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
    End Sub
    ''' <summary>
    ''' Opens a connection and returns a reader bound to it. Because of
    ''' CommandBehavior.CloseConnection, the connection closes only when the reader is closed, so
    ''' the caller must close it.
    ''' </summary>
    Private Function WebSubscribedActionLoadById_DR(ByVal WebSubscribedActionId As Integer) As SqlDataReader

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebSubscribedAction_LoadById", connection)
        With command.Parameters
            .Add("@WebSubscribedActionId", SqlDbType.Int).Value = WebSubscribedActionId
        End With
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function
    ''' <summary>
    ''' Builds one model object per row of WebSubscribedAction_LoadAvailable, in the order the
    ''' procedure returns the rows. When there are no rows, the method returns the empty list
    ''' created here, not Nothing.
    ''' </summary>
    Public Overrides Function LoadAvailable() As GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Web.WebSubscribedAction)

        Dim list As New GartaNia.Fundamentals.Model.GartaNiaObjectList(Of Fundamentals.Model.Web.WebSubscribedAction)

        Dim dr As WebSubscribedActionListLoadAvailable = Nothing
        Try
            dr = New WebSubscribedActionListLoadAvailable(WebSubscribedActionListLoadAvailable_DR())
            While dr.Read
                Dim WebSubscribedAction As Fundamentals.Model.Web.WebSubscribedAction = Fundamentals.Model.Web.WebSubscribedAction.Create(DatabaseProvider)
                FillProperties(WebSubscribedAction, dr)
                list.Add(WebSubscribedAction)
            End While
        Finally
            If dr IsNot Nothing Then
                dr.Close()
            End If
        End Try
        Return list

    End Function
    ''' <summary>
    ''' Fills the same base fields as the LoadById overload. It then attaches a WebSiteSubscription
    ''' and the website's URL, id and title, all taken from the joined columns of the same row.
    ''' </summary>
    Private Sub FillProperties(ByVal ObjectData As Fundamentals.Model.Web.WebSubscribedAction, ByVal dr As WebSubscribedActionListLoadAvailable)
        ObjectData.SubscribedActionId = dr.SubscribedActionId
        ObjectData.Type = dr.Type
        ObjectData.WebCommentId = dr.WebCommentId
        ObjectData.DocumentId = dr.DocumentId
        ObjectData.StreamFolderId = dr.StreamFolderId
        ObjectData.Created = dr.Created
        ObjectData.CreatedBy = dr.CreatedBy
        With ObjectData
            ' Each row gets a new subscription object built from that row's columns. TableId
            ' arrives as an integer and is cast to the TableId enum unchecked, so a number outside
            ' the enum's members is kept as is.
            .WebSiteSubscription = New Fundamentals.Model.Web.WebSiteSubscription(Me.Provider) With {.WebSiteSubscriptionId = dr.WebSiteSubscriptionId, .UserId = dr.UserId, .NotificationSent = dr.NotificationSent, .RecordId = dr.RecordId, .TableId = CType(dr.TableId, Fundamentals.Enums.TableId)}
            .WebSiteUrl = dr.WebSiteUrl
            .WebSiteId = dr.WebSiteId
            .WebSiteTitle = dr.WebSiteTitle
        End With
    End Sub



    ''' <summary>
    ''' Typed view over the LoadById reader. The GetOrdinal override looks up each column's position
    ''' by name and stores it in the matching field. Each property then reads the current row at
    ''' that stored position.
    ''' </summary>
    Private Class WebSubscribedActionLoadById
        Inherits Provider.StoredProcedureWrapperBase
        Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        ''' <summary>
        ''' These fields hold column positions, not values, which is why even _Created is an
        ''' Integer.
        ''' </summary>
        Private _SubscribedActionId As Integer
        Private _Type As Integer
        Private _WebCommentId As Integer
        Private _DocumentId As Integer
        Private _StreamFolderId As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Protected Overrides Sub GetOrdinal()
            _SubscribedActionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscribedActionId")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _StreamFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("StreamFolderId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
        End Sub
        ReadOnly Property SubscribedActionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SubscribedActionId)
            End Get
        End Property
        ReadOnly Property Type() As Fundamentals.Model.Web.WebSubscribedAction.ActionType
            Get
                Return CType(GartaNiaDB.GetInteger(_Type), Fundamentals.Model.Web.WebSubscribedAction.ActionType)
            End Get
        End Property
        ReadOnly Property WebCommentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebCommentId)
            End Get
        End Property
        ReadOnly Property DocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property
        ReadOnly Property StreamFolderId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_StreamFolderId)
            End Get
        End Property
        ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Reader view over WebSubscribedAction_LoadAvailable, whose rows carry the action columns plus
    ''' the subscription and website columns. It uses the same look-up-position-then-read pattern as
    ''' WebSubscribedActionLoadById.
    ''' </summary>
    Private Class WebSubscribedActionListLoadAvailable
        Inherits Provider.StoredProcedureWrapperBase
        Sub New(ByVal dataReader As SqlDataReader)
            MyBase.New(dataReader)
        End Sub

        Private _SubscribedActionId As Integer
        Private _Type As Integer
        Private _WebCommentId As Integer
        Private _DocumentId As Integer
        Private _StreamFolderId As Integer
        Private _Created As Integer
        Private _CreatedBy As Integer
        Private _UserId As Integer
        Private _NotificationSent As Integer
        Private _WebSiteSubscriptionId As Integer
        Private _WebSiteId As Integer
        Private _RecordId As Integer
        Private _TableId As Integer
        Private _WebSiteUrl As Integer
        Private _WebSiteTitle As Integer
        Protected Overrides Sub GetOrdinal()
            _SubscribedActionId = GartaNiaDB.SQLDataReader.GetOrdinal("SubscribedActionId")
            _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
            _WebCommentId = GartaNiaDB.SQLDataReader.GetOrdinal("WebCommentId")
            _DocumentId = GartaNiaDB.SQLDataReader.GetOrdinal("DocumentId")
            _StreamFolderId = GartaNiaDB.SQLDataReader.GetOrdinal("StreamFolderId")
            _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
            _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
            _UserId = GartaNiaDB.SQLDataReader.GetOrdinal("UserId")
            _WebSiteSubscriptionId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteSubscriptionId")
            _NotificationSent = GartaNiaDB.SQLDataReader.GetOrdinal("NotificationSent")
            _WebSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("WebSiteId")
            _RecordId = GartaNiaDB.SQLDataReader.GetOrdinal("RecordId")
            _TableId = GartaNiaDB.SQLDataReader.GetOrdinal("TableId")
            ' The website's URL and title come from columns named URL and Title, so these two
            ' properties are named differently from their columns.
            _WebSiteUrl = GartaNiaDB.SQLDataReader.GetOrdinal("URL")
            _WebSiteTitle = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
        End Sub
        ReadOnly Property SubscribedActionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_SubscribedActionId)
            End Get
        End Property
        ReadOnly Property Type() As Fundamentals.Model.Web.WebSubscribedAction.ActionType
            Get
                Return CType(GartaNiaDB.GetInteger(_Type), Fundamentals.Model.Web.WebSubscribedAction.ActionType)
            End Get
        End Property
        ReadOnly Property WebCommentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebCommentId)
            End Get
        End Property
        ReadOnly Property DocumentId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_DocumentId)
            End Get
        End Property
        ReadOnly Property StreamFolderId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_StreamFolderId)
            End Get
        End Property
        ReadOnly Property Created() As Date
            Get
                Return GartaNiaDB.GetDateTime(_Created)
            End Get
        End Property
        ReadOnly Property CreatedBy() As Integer
            Get
                Return GartaNiaDB.GetInteger(_CreatedBy)
            End Get
        End Property

        ReadOnly Property UserId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_UserId)
            End Get
        End Property
        ReadOnly Property WebSiteSubscriptionId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteSubscriptionId)
            End Get
        End Property
        ReadOnly Property NotificationSent() As Boolean
            Get
                Return GartaNiaDB.GetBoolean(_NotificationSent)
            End Get
        End Property
        ReadOnly Property WebSiteId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_WebSiteId)
            End Get
        End Property
        ReadOnly Property RecordId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_RecordId)
            End Get
        End Property
        ''' <summary>
        ''' Returned as a raw Integer; FillProperties does the cast to the TableId enum.
        ''' </summary>
        ReadOnly Property TableId() As Integer
            Get
                Return GartaNiaDB.GetInteger(_TableId)
            End Get
        End Property
        ReadOnly Property WebSiteUrl() As String
            Get
                Return GartaNiaDB.GetString(_WebSiteUrl)
            End Get
        End Property
        ReadOnly Property WebSiteTitle() As String
            Get
                Return GartaNiaDB.GetString(_WebSiteTitle)
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Follows the same connection rule as WebSubscribedActionLoadById_DR but sends no parameters
    ''' to the procedure.
    ''' </summary>
    Private Function WebSubscribedActionListLoadAvailable_DR() As SqlDataReader

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebSubscribedAction_LoadAvailable", connection)
        command.CommandType = CommandType.StoredProcedure
        connection.Open()
        Return command.ExecuteReader(CommandBehavior.CloseConnection)

    End Function
    ''' <summary>
    ''' Removes one record by id through WebSubscribedAction_Delete, and the Finally closes the
    ''' connection whether or not execution throws. Nothing reports whether a matching row existed.
    ''' </summary>
    Public Overrides Sub Delete(ByVal subscribedActionId As Integer)

        Dim connection As New SqlConnection(DatabaseProvider.ConnectionString)
        Dim command As New SqlCommand("WebSubscribedAction_Delete", connection)
        command.Parameters.Add("@SubscribedActionId", SqlDbType.Int).Value = subscribedActionId
        command.CommandType = CommandType.StoredProcedure
        Try
            connection.Open()
            command.ExecuteNonQuery()
        Finally
            connection.Close()
        End Try

    End Sub

End Class
End Namespace
