' Reads and writes external publish site records through SQL Server stored procedures for the
' database provider. Each public operation builds its own connection from the provider's
' connection string, runs one named procedure and closes that connection again. Loads take three
' steps: a private _DR function returns an open reader tied to its connection, a nested wrapper
' class resolves column positions and exposes typed column values, and a FillProperties overload
' copies one row into a new site object. Passwords pass through the encryption helper on save and
' the decryption helper on every load, so the stored column holds whatever the encryption helper
' produces.
Imports Microsoft.Data.SqlClient
Namespace Model.Providers.Database
    Partial Public Class ExternalPublishSite
        Inherits Providers.ExternalPublish.ExternalPublishSite
        ''' <summary>
        ''' Casts the inherited provider to the database provider type, which supplies
        ''' ConnectionString and UserId to every method below; CType throws InvalidCastException if
        ''' it holds another provider type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Providers.Database.Provider
            Get
                Return CType(Provider, Providers.Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Takes only a database provider and passes it to the base class, so the cast in
        ''' DatabaseProvider matches what was given here.
        ''' </summary>
        Public Sub New(ByVal provider As Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Removes one site by running ExternalPublishSite_Delete; the Finally closes the
        ''' connection whether the procedure succeeds or throws, and any SQL error still reaches the
        ''' caller.
        ''' </summary>
        Public Overrides Sub Delete(ByVal id As Integer)
            ' Each call creates its own connection and command; nothing is shared between calls or
            ' kept on the instance.
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_Delete", conn)
            comm.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = id
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Sends every editable field to ExternalPublishSite_Save and treats the procedure's RETURN
        ''' value as the site id, storing it on the passed object and also returning it, so a caller
        ''' that holds the object sees the id afterwards.
        ''' </summary>
        Public Overrides Function Save(ByVal externalPublishSite As Model.ExternalPublish.ExternalPublishSite) As Integer
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_Save", conn)
            With comm.Parameters
                ' The id the object carries now is only sent in; the object ends up with the value
                ' that comes back in @ReturnId.
                .Add("@ExternalPublishSiteId", SqlDbType.Int).Value = externalPublishSite.ExternalPublishSiteId
                .Add("@Name", SqlDbType.NVarChar, 100).Value = externalPublishSite.Name
                ' Type and PublishAsPdf are enums on the model and go over as integers; every
                ' FillProperties overload casts them back.
                .Add("@Type", SqlDbType.Int).Value = externalPublishSite.Type
                .Add("@TargetSiteUrl", SqlDbType.NVarChar, 255).Value = externalPublishSite.TargetSiteUrl
                .Add("@GraphAPIClientID", SqlDbType.NVarChar, 50).Value = externalPublishSite.GraphAPIClientID
                ' No size is given, so SqlClient takes the parameter size from the length of the
                ' value.
                .Add("@PublishAsName", SqlDbType.NVarChar).Value = externalPublishSite.PublishAsName
                .Add("@UserName", SqlDbType.NVarChar, 100).Value = externalPublishSite.UserName
                ' The model holds the plain password and it is encrypted only here, so the 350
                ' limit applies to the encrypted text rather than to what the user typed.
                .Add("@Password", SqlDbType.NVarChar, 350).Value = GartaNia.Fundamentals.Functions.Password.EncryptData(externalPublishSite.Password)
                .Add("@Position", SqlDbType.Int).Value = externalPublishSite.Position
                .Add("@PublishAsPdf", SqlDbType.Int).Value = externalPublishSite.PublishAsPdf
                .Add("@FixedPath", SqlDbType.NVarChar, 255).Value = externalPublishSite.FixedPath
                ' A ReturnValue parameter receives the integer from the procedure's RETURN
                ' statement, and SqlClient fills it only after the command has executed.
                .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            End With
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            ' Runs after the Finally has closed the connection, because parameter values stay
            ' readable on the command. For example, a RETURN of 42 sets ExternalPublishSiteId to
            ' 42 and Save returns 42.
            externalPublishSite.ExternalPublishSiteId = CType(comm.Parameters("@ReturnId").Value, Integer)
            conn.Dispose()
            Return externalPublishSite.ExternalPublishSiteId
        End Function

        ''' <summary>
        ''' Runs ExternalPublishSite_CheckName for a name together with a site id and returns the
        ''' procedure's RETURN value as a Boolean, with the same per-call connection handling as
        ''' Save.
        ''' </summary>
        Public Overrides Function CheckName(ByVal externalPublishSiteId As Integer, ByVal name As String) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_CheckName", conn)
            With comm.Parameters
                .Add("@ExternalPublishSiteId", SqlDbType.Int).Value = externalPublishSiteId
                .Add("@Name", SqlDbType.NVarChar, 100).Value = name
                .Add("@ReturnResult", SqlDbType.Bit).Direction = ParameterDirection.ReturnValue
            End With
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            ' CBool turns a returned 0 into False and any other value into True.
            Dim result As Boolean = CBool(comm.Parameters("@ReturnResult").Value)
            conn.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Typed view over the rows of ExternalPublishSite_LoadAll. GetOrdinal stores each column's
        ''' position, and each property reads the current row at that position through GartaNiaDB.
        ''' It has thirteen columns, adding UserNames and UserGroups to the eleven that the other
        ''' two wrappers share.
        ''' </summary>
        Private Class ExternalPublishSiteLoadAll
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Resolves column names to positions; SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the result set lacks any of these thirteen columns.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TargetSiteUrl = GartaNiaDB.SQLDataReader.GetOrdinal("TargetSiteUrl")
                _GraphAPIClientID = GartaNiaDB.SQLDataReader.GetOrdinal("GraphAPIClientID")
                _PublishAsName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsName")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PublishAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsPdf")
                _FixedPath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedPath")
                _UserNames = GartaNiaDB.SQLDataReader.GetOrdinal("UserNames")
                _UserGroups = GartaNiaDB.SQLDataReader.GetOrdinal("UserGroups")
            End Sub

            ''' <summary>
            ''' Holds a column position, not a value; every underscore field in the three wrapper
            ''' classes follows this pattern.
            ''' </summary>
            Private _ExternalPublishSiteId As Integer
            Public ReadOnly Property ExternalPublishSiteId() As Integer
                Get
                    ' Reads from whichever row the reader is on, so it only gives a row's data
                    ' inside the Read loop of the load methods.
                    Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Type As Integer
            ''' <summary>
            ''' Returned as a plain integer; the conversion to ExternalPublishSiteType happens in
            ''' FillProperties.
            ''' </summary>
            Public ReadOnly Property Type() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Private _TargetSiteUrl As Integer
            Public ReadOnly Property TargetSiteUrl() As String
                Get
                    Return GartaNiaDB.GetString(_TargetSiteUrl)
                End Get
            End Property

            Private _GraphAPIClientID As Integer
            Public ReadOnly Property GraphAPIClientID() As String
                Get
                    Return GartaNiaDB.GetString(_GraphAPIClientID)
                End Get
            End Property

            Private _PublishAsName As Integer
            Public ReadOnly Property PublishAsName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishAsName)
                End Get
            End Property

            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _Password As Integer
            ''' <summary>
            ''' Returns the stored, still encrypted text; FillProperties decrypts it.
            ''' </summary>
            Public ReadOnly Property Password() As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property

            Private _PublishAsPdf As Integer
            Public ReadOnly Property PublishAsPdf() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishAsPdf)
                End Get
            End Property

            Private _FixedPath As Integer
            Public ReadOnly Property FixedPath() As String
                Get
                    Return GartaNiaDB.GetString(_FixedPath)
                End Get
            End Property

            Private _UserNames As Integer
            ''' <summary>
            ''' Only this wrapper exposes UserNames and UserGroups, so only LoadAll fills those
            ''' model properties.
            ''' </summary>
            Public ReadOnly Property UserNames() As String
                Get
                    Return GartaNiaDB.GetString(_UserNames)
                End Get
            End Property

            Private _UserGroups As Integer
            Public ReadOnly Property UserGroups() As String
                Get
                    Return GartaNiaDB.GetString(_UserGroups)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Returns every row the procedure yields, in that row order, as a new list; an empty
        ''' result gives an empty list, not Nothing. Each row becomes a fresh object from
        ''' ExternalPublishSite.Create with this provider and is filled by the LoadAll overload of
        ''' FillProperties.
        ''' </summary>
        Public Overrides Function LoadAll(ByVal loadExtendedInfo As Boolean, ByVal ignorePermissions As Boolean, ByVal loadFtpSites As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)
            Dim result As New GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)
            Dim dr As ExternalPublishSiteLoadAll = Nothing
            Try
                ' The reader is opened with CommandBehavior.CloseConnection, so its connection
                ' stays open until the reader is closed; the Finally closes the wrapper even if
                ' mapping a row throws.
                dr = New ExternalPublishSiteLoadAll(ExternalPublishSiteLoadAll_DR(loadExtendedInfo, ignorePermissions, loadFtpSites))
                Do While dr.Read
                    Dim data As Model.ExternalPublish.ExternalPublishSite = Model.ExternalPublish.ExternalPublishSite.Create(DatabaseProvider)
                    ' Overload resolution on the wrapper type picks the FillProperties that also
                    ' sets UserNames and UserGroups.
                    FillProperties(data, dr)
                    result.Add(data)
                Loop
            Finally
                ' dr stays Nothing if the _DR call threw, and that function has then already
                ' closed its own connection.
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Copies one LoadAll row into the model object. The integer Type and PublishAsPdf columns
        ''' are cast to their enums with CType, which does no range check, so an unknown number such
        ''' as 99 is kept as an undefined enum value.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishSite, ByVal dr As ExternalPublishSiteLoadAll)
            With objectData
                .ExternalPublishSiteId = dr.ExternalPublishSiteId
                .Name = dr.Name
                .Type = CType(dr.Type, Model.ExternalPublish.ExternalPublishSiteType)
                .TargetSiteUrl = dr.TargetSiteUrl
                .GraphAPIClientID = dr.GraphAPIClientID
                .PublishAsName = dr.PublishAsName
                .UserName = dr.UserName
                ' Reverses the EncryptData call in Save, leaving the model object with the plain
                ' password.
                .Password = GartaNia.Fundamentals.Functions.Password.DecryptData(dr.Password)
                .Position = dr.Position
                .UserNames = dr.UserNames
                .UserGroups = dr.UserGroups
                .PublishAsPdf = CType(dr.PublishAsPdf, Model.ExternalPublish.ExternalPublishSite.PublishType)
                .FixedPath = dr.FixedPath
            End With
        End Sub

        ''' <summary>
        ''' Opens the connection before the Try so that a failed Open leaves nothing to close; if
        ''' ExecuteReader throws, the Catch closes the connection and rethrows. On success the
        ''' returned reader owns the connection, and closing the reader closes the connection.
        ''' </summary>
        Private Function ExternalPublishSiteLoadAll_DR(ByVal loadExtendedInfo As Boolean, ByVal ignorePermissions As Boolean, ByVal loadFtpSites As Boolean) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_LoadAll", conn)
            ' With ignorePermissions set, 0 is sent in place of the provider's current user id.
            ' For example, ignorePermissions True with UserId 17 sends 0, and False sends 17.
            comm.Parameters.Add("@UserId", SqlDbType.Int).Value = If(ignorePermissions, 0, DatabaseProvider.UserId)
            ' Both flags are only passed through; the same wrapper reads the result, so every flag
            ' combination has to return all thirteen columns that GetOrdinal looks up.
            comm.Parameters.Add("@LoadExtendedInfo", SqlDbType.Bit).Value = loadExtendedInfo
            comm.Parameters.Add("@LoadFtpSites", SqlDbType.Bit).Value = loadFtpSites
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Typed view over ExternalPublishSite_LoadById rows, with the same eleven columns as the
        ''' LoadAll wrapper minus UserNames and UserGroups.
        ''' </summary>
        Private Class ExternalPublishSiteLoadById
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TargetSiteUrl = GartaNiaDB.SQLDataReader.GetOrdinal("TargetSiteUrl")
                _GraphAPIClientID = GartaNiaDB.SQLDataReader.GetOrdinal("GraphAPIClientID")
                _PublishAsName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsName")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PublishAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsPdf")
                _FixedPath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedPath")
            End Sub

            Private _ExternalPublishSiteId As Integer
            Public ReadOnly Property ExternalPublishSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Type As Integer
            Public ReadOnly Property Type() As Integer
                Get
                    ' Integer form of the site type; FillProperties converts it to
                    ' ExternalPublishSiteType.
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Private _TargetSiteUrl As Integer
            Public ReadOnly Property TargetSiteUrl() As String
                Get
                    Return GartaNiaDB.GetString(_TargetSiteUrl)
                End Get
            End Property

            Private _GraphAPIClientID As Integer
            Public ReadOnly Property GraphAPIClientID() As String
                Get
                    Return GartaNiaDB.GetString(_GraphAPIClientID)
                End Get
            End Property

            Private _PublishAsName As Integer
            Public ReadOnly Property PublishAsName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishAsName)
                End Get
            End Property

            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _Password As Integer
            Public ReadOnly Property Password() As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property

            Private _PublishAsPdf As Integer
            Public ReadOnly Property PublishAsPdf() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishAsPdf)
                End Get
            End Property

            Private _FixedPath As Integer
            Public ReadOnly Property FixedPath() As String
                Get
                    Return GartaNiaDB.GetString(_FixedPath)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. If it yields several, only the first
        ''' is mapped and the rest are dropped when the reader closes.
        ''' </summary>
        Public Overrides Function LoadById(ByVal id As Integer) As Model.ExternalPublish.ExternalPublishSite
            Dim result As Model.ExternalPublish.ExternalPublishSite = Nothing
            Dim dr As ExternalPublishSiteLoadById = Nothing
            Try
                dr = New ExternalPublishSiteLoadById(ExternalPublishSiteLoadById_DR(id))
                If dr.Read() Then
                    ' The object is created only once a row exists, which is why a missing id
                    ' gives Nothing rather than an empty site.
                    result = Model.ExternalPublish.ExternalPublishSite.Create(DatabaseProvider)
                    FillProperties(result, dr)
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Overload for LoadById rows. It applies the same decryption and unchecked enum casts as
        ''' the LoadAll overload but does not set UserNames or UserGroups.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishSite, ByVal dr As ExternalPublishSiteLoadById)
            With objectData
                .ExternalPublishSiteId = dr.ExternalPublishSiteId
                .Name = dr.Name
                .Type = CType(dr.Type, Model.ExternalPublish.ExternalPublishSiteType)
                .TargetSiteUrl = dr.TargetSiteUrl
                .GraphAPIClientID = dr.GraphAPIClientID
                .PublishAsName = dr.PublishAsName
                .UserName = dr.UserName
                .Password = GartaNia.Fundamentals.Functions.Password.DecryptData(dr.Password)
                .Position = dr.Position
                .PublishAsPdf = CType(dr.PublishAsPdf, Model.ExternalPublish.ExternalPublishSite.PublishType)
                .FixedPath = dr.FixedPath
            End With
        End Sub

        ''' <summary>
        ''' Column set identical to the LoadById wrapper. Its separate type is what sends
        ''' LoadByElement rows to the third FillProperties overload.
        ''' </summary>
        Private Class ExternalPublishSiteLoadByElement
            Inherits Providers.Database.Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _ExternalPublishSiteId = GartaNiaDB.SQLDataReader.GetOrdinal("ExternalPublishSiteId")
                _Name = GartaNiaDB.SQLDataReader.GetOrdinal("Name")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _TargetSiteUrl = GartaNiaDB.SQLDataReader.GetOrdinal("TargetSiteUrl")
                _GraphAPIClientID = GartaNiaDB.SQLDataReader.GetOrdinal("GraphAPIClientID")
                _PublishAsName = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsName")
                _UserName = GartaNiaDB.SQLDataReader.GetOrdinal("UserName")
                _Password = GartaNiaDB.SQLDataReader.GetOrdinal("Password")
                _Position = GartaNiaDB.SQLDataReader.GetOrdinal("Position")
                _PublishAsPdf = GartaNiaDB.SQLDataReader.GetOrdinal("PublishAsPdf")
                _FixedPath = GartaNiaDB.SQLDataReader.GetOrdinal("FixedPath")
            End Sub

            Private _ExternalPublishSiteId As Integer
            Public ReadOnly Property ExternalPublishSiteId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExternalPublishSiteId)
                End Get
            End Property

            Private _Name As Integer
            Public ReadOnly Property Name() As String
                Get
                    Return GartaNiaDB.GetString(_Name)
                End Get
            End Property

            Private _Type As Integer
            Public ReadOnly Property Type() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property

            Private _TargetSiteUrl As Integer
            Public ReadOnly Property TargetSiteUrl() As String
                Get
                    Return GartaNiaDB.GetString(_TargetSiteUrl)
                End Get
            End Property

            Private _GraphAPIClientID As Integer
            Public ReadOnly Property GraphAPIClientID() As String
                Get
                    Return GartaNiaDB.GetString(_GraphAPIClientID)
                End Get
            End Property

            Private _PublishAsName As Integer
            Public ReadOnly Property PublishAsName() As String
                Get
                    Return GartaNiaDB.GetString(_PublishAsName)
                End Get
            End Property

            Private _UserName As Integer
            Public ReadOnly Property UserName() As String
                Get
                    Return GartaNiaDB.GetString(_UserName)
                End Get
            End Property

            Private _Password As Integer
            Public ReadOnly Property Password() As String
                Get
                    Return GartaNiaDB.GetString(_Password)
                End Get
            End Property

            Private _Position As Integer
            Public ReadOnly Property Position() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Position)
                End Get
            End Property

            Private _PublishAsPdf As Integer
            Public ReadOnly Property PublishAsPdf() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_PublishAsPdf)
                End Get
            End Property

            Private _FixedPath As Integer
            Public ReadOnly Property FixedPath() As String
                Get
                    Return GartaNiaDB.GetString(_FixedPath)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Passes a record id, a table id, the published flag and the current user id to
        ''' ExternalPublishSite_LoadByElement and maps every returned row in order. No rows give an
        ''' empty list.
        ''' </summary>
        Public Overrides Function LoadByElement(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal isPublished As Boolean) As GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)
            Dim result As New GartaNiaObjectList(Of Model.ExternalPublish.ExternalPublishSite)
            Dim dr As ExternalPublishSiteLoadByElement = Nothing
            Try
                ' Same ownership as in LoadAll: the reader holds the connection, and the Finally
                ' closing the wrapper ends both.
                dr = New ExternalPublishSiteLoadByElement(ExternalPublishSiteLoadByElement_DR(recordId, tableId, isPublished))
                Do While dr.Read
                    Dim data As Model.ExternalPublish.ExternalPublishSite = Model.ExternalPublish.ExternalPublishSite.Create(DatabaseProvider)
                    FillProperties(data, dr)
                    result.Add(data)
                Loop
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Same mapping as the LoadById overload, including password decryption and unchecked enum
        ''' casts; UserNames and UserGroups are not set.
        ''' </summary>
        Private Sub FillProperties(ByRef objectData As Model.ExternalPublish.ExternalPublishSite, ByVal dr As ExternalPublishSiteLoadByElement)
            With objectData
                .ExternalPublishSiteId = dr.ExternalPublishSiteId
                .Name = dr.Name
                .Type = CType(dr.Type, Model.ExternalPublish.ExternalPublishSiteType)
                .TargetSiteUrl = dr.TargetSiteUrl
                .GraphAPIClientID = dr.GraphAPIClientID
                .PublishAsName = dr.PublishAsName
                .UserName = dr.UserName
                .Password = GartaNia.Fundamentals.Functions.Password.DecryptData(dr.Password)
                .Position = dr.Position
                .PublishAsPdf = CType(dr.PublishAsPdf, Model.ExternalPublish.ExternalPublishSite.PublishType)
                .FixedPath = dr.FixedPath
            End With
        End Sub

        ''' <summary>
        ''' The reordering is done entirely by the procedure and no model object is touched, so an
        ''' already loaded list keeps its old Position values until it is loaded again.
        ''' </summary>
        Public Overrides Sub MoveUp(ByVal id As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_MoveUp", conn)
            comm.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = id
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Counterpart of MoveUp with the same connection handling; callers must reload to see the
        ''' new positions.
        ''' </summary>
        Public Overrides Sub MoveDown(ByVal id As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_MoveDown", conn)
            comm.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = id
            comm.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                comm.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Same open-then-hand-over pattern as ExternalPublishSiteLoadAll_DR: the connection closes
        ''' with the returned reader, or in the Catch if execution throws.
        ''' </summary>
        Private Function ExternalPublishSiteLoadById_DR(ByVal id As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_LoadById", conn)
            comm.Parameters.Add("@ExternalPublishSiteId", SqlDbType.Int).Value = id
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function

        ''' <summary>
        ''' Unlike ExternalPublishSiteLoadAll_DR, there is no flag to leave out the user here;
        ''' DatabaseProvider.UserId is always sent.
        ''' </summary>
        Private Function ExternalPublishSiteLoadByElement_DR(ByVal recordId As Integer, ByVal tableId As Enums.TableId, ByVal isPublished As Boolean) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim comm As New SqlCommand("ExternalPublishSite_LoadByElement", conn)
            comm.Parameters.Add("@RecordId", SqlDbType.Int).Value = recordId
            ' The TableId enum is sent through an Int parameter as its numeric value.
            comm.Parameters.Add("@TableId", SqlDbType.Int).Value = tableId
            comm.Parameters.Add("@IsPublished", SqlDbType.Bit).Value = isPublished
            comm.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            comm.CommandType = CommandType.StoredProcedure
            conn.Open()
            Try
                Return comm.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                conn.Close()
                Throw
            End Try
        End Function


    End Class
End Namespace
