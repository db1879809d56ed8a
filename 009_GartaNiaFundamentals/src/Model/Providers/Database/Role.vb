' Maps permission roles and their functions between SQL Server stored procedures and the
' Permission model classes, as the database-backed override of Providers.Role. Reads follow one
' path: a private _DR method opens a connection, runs a stored procedure and returns a
' SqlDataReader opened with CommandBehavior.CloseConnection. A nested StoredProcedureWrapperBase
' subclass then maps column names to ordinals and exposes typed properties, and a FillProperties
' overload copies each row into a new role object. Writes, link changes and the name and
' dependence checks each open and close their own connection and take their result from the
' procedure's return value. LoadRolesForItem also rewrites the returned paths so they start at the
' queried item's display name instead of its full path.
Imports GartaNia.Fundamentals.Enums
Imports GartaNia.Fundamentals.Model.Permission
Imports Microsoft.Data.SqlClient
Imports System.Data.SqlTypes
Imports System.Linq

Namespace Model.Providers.Database

    ''' <summary>
    ''' Declares no fields of its own, and every method builds its own connection and command, so
    ''' the public methods can be called in any order.
    ''' </summary>
    Public Class Role
        Inherits Providers.Role

        ''' <summary>
        ''' The provider goes to the base class; DatabaseProvider reads it back through
        ''' MyBase.Provider for connection strings and the current UserId.
        ''' </summary>
        Public Sub New(ByVal provider As Database.Provider)
            MyBase.New(provider)
        End Sub

        ''' <summary>
        ''' Every command below gets its connection string and, where sent, the current UserId
        ''' through this property.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider() As Database.Provider
            Get
                ' DirectCast throws InvalidCastException if the base Provider is not a
                ' Database.Provider, so each database call here depends on that type.
                Return DirectCast(MyBase.Provider, Database.Provider)
            End Get
        End Property

        ''' <summary>
        ''' Loads one role by id and builds the subclass that matches its stored RoleType. Returns
        ''' Nothing when no row comes back or when the type has no branch below. Functions are
        ''' attached only when loadFunctions is True.
        ''' </summary>
        Public Overrides Function LoadByRoleId(ByVal roleId As Integer, _
                Optional ByVal loadFunctions As Boolean = False) As GartaNia.Fundamentals.Model.Permission.Role
            Dim dr As RoleLoadById = Nothing

            Try
                ' Role_SelectById returns no Id column, so the role's id is taken from the roleId
                ' argument further down.
                dr = New RoleLoadById(RoleLoadById_DR(roleId))
                ' Only the first row is read; with no row the method falls through to the final
                ' Return Nothing.
                If dr.Read() Then
                    Dim newRole As GartaNia.Fundamentals.Model.Permission.Role = Nothing

                    ' Only six role types get a class here. For any other stored type, newRole
                    ' stays Nothing and Nothing is returned even though a row was found.
                    ' dr.RoleType is an Integer compared against enum members, so the stored
                    ' number must equal the member's value.
                    If dr.RoleType = RoleType.Organizational Then
                        newRole = New OrganizationalRole(Me.Provider)
                    ElseIf dr.RoleType = RoleType.Administrative Then
                        newRole = New AdministrativeRole(Me.Provider)
                    ElseIf dr.RoleType = RoleType.AB Then
                        newRole = New ABRole(Me.Provider)
                    ElseIf dr.RoleType = RoleType.Template Then
                        newRole = New TemplateRole(Me.Provider)
                    ElseIf dr.RoleType = RoleType.Agenda Then
                        newRole = New AgendaRole(Me.Provider)
                    ElseIf dr.RoleType = RoleType.MetaformField Then
                        newRole = New MetaformFieldRole(Me.Provider)
                    End If

                    If Not newRole Is Nothing Then
                        ' Set from the argument because the RoleLoadById wrapper has no Id
                        ' property to copy from.
                        newRole.RoleId = roleId
                        FillProperties(newRole, dr)
                        ' Functions are loaded only when asked for and only for a positive id.
                        ' LoadFunctionsInRole opens a second connection while this reader is still
                        ' open, because each _DR method creates its own SqlConnection.
                        If loadFunctions AndAlso roleId > 0 Then newRole.Functions = LoadFunctionsInRole(newRole.RoleId, newRole.RoleType)

                    End If

                    ' Returning inside Try still runs Finally, so the reader and its connection
                    ' are closed before the caller receives the role.
                    Return newRole
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Overload for the single-role reader: copies Description, Name and PermissionLocked.
        ''' RoleId is not set here because this reader exposes no Id, so LoadByRoleId sets it first.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Permission.Role, _
                ByVal dr As RoleLoadById)
            ObjectData.Description = dr.Description
            ObjectData.DisplayName = dr.Name
            ObjectData.IsPermissionLocked = dr.PermissionLocked
        End Sub

        ''' <summary>
        ''' Writes the role's core columns through Role_Save, then links functions for some role
        ''' types. The id comes back as the procedure's return value. That value is returned as is,
        ''' and a value of zero or less skips the function step.
        ''' </summary>
        Public Overrides Function Save(ByVal role As GartaNia.Fundamentals.Model.Permission.Role) As Integer
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_Save", conn)
            Dim roleId As Integer

            Try
                ' The enum is sent as its integer. @Id is the RoleId the object currently holds,
                ' with no check made here.
                cmd.Parameters.Add("@RoleType", SqlDbType.Int).Value = CInt(role.RoleType)
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = role.RoleId
                cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 50).Value = role.DisplayName
                cmd.Parameters.Add("@Description", SqlDbType.NVarChar, 50).Value = role.Description
                cmd.Parameters.Add("@PermissionLocked", SqlDbType.Bit).Value = role.IsPermissionLocked
                ' Declared as ReturnValue, so it receives the integer the procedure RETURNs, not a
                ' result set or an output column.
                cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()
                ' Read only after ExecuteNonQuery, once the return value is filled in. Example: if
                ' Role_Save returns 42, roleId becomes 42 and every link below is made to role 42,
                ' even if role.RoleId was 0 when sent.
                roleId = CInt(cmd.Parameters("@ReturnId").Value)

                ' Only Administrative, Organizational, Template and AB roles have their Functions
                ' written here; other types save just the core columns. This method only adds
                ' links and never removes any. Each AddFunction call uses its own connection and
                ' no transaction spans the loop, so if a link fails partway, the links already
                ' written stay and the exception passes out after Finally.
                If roleId > 0 Then
                    If TypeOf role Is AdministrativeRole Then
                        ' The cast only reaches each subclass's Functions list through its own
                        ' type. A new role type with functions needs its own branch here to be
                        ' saved.
                        For Each f As GartaNia.Fundamentals.Model.Permission.Function In DirectCast(role, AdministrativeRole).Functions
                            AddFunction(roleId, f.FunctionId)
                        Next
                    ElseIf TypeOf role Is OrganizationalRole Then
                        For Each f As GartaNia.Fundamentals.Model.Permission.Function In DirectCast(role, OrganizationalRole).Functions
                            AddFunction(roleId, f.FunctionId)
                        Next
                    ElseIf TypeOf role Is TemplateRole Then
                        For Each f As GartaNia.Fundamentals.Model.Permission.Function In DirectCast(role, TemplateRole).Functions
                            AddFunction(roleId, f.FunctionId)
                        Next
                    ElseIf TypeOf role Is ABRole Then
                        For Each f As GartaNia.Fundamentals.Model.Permission.Function In DirectCast(role, ABRole).Functions
                            AddFunction(roleId, f.FunctionId)
                        Next
                    End If
                End If

            Finally
                ' Closes the Save connection even when a link fails. AddFunction's connections are
                ' separate and closed in its own Finally.
                conn.Close()
            End Try

            ' Returns the id from the procedure, not role.RoleId; the role object itself is not
            ' updated with it.
            Return roleId
        End Function

        ''' <summary>
        ''' Links one function to a role through Role_AddFunction on a short-lived connection of its
        ''' own. SaveFunction runs the same procedure but takes its arguments in the opposite order.
        ''' </summary>
        Private Sub AddFunction(ByVal roleId As Integer, ByVal functionId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_AddFunction", conn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@RoleId", SqlDbType.Int).Value = roleId
            cmd.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Calls Role_Delete with the role id and the provider's current UserId. Nothing the
        ''' procedure returns is read, so a missing id gives no signal here.
        ''' </summary>
        Public Overrides Sub Delete(ByVal roleId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_Delete", conn)

            Try
                cmd.Parameters.Add("@Id", SqlDbType.Int).Value = roleId
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.CommandType = CommandType.StoredProcedure
                conn.Open()
                cmd.ExecuteNonQuery()

            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Loads every Organizational role through the type filter. If no rows come back, the list
        ''' is empty rather than Nothing.
        ''' </summary>
        Public Overrides Function LoadAllOrganizationalRoles() As GartaNiaObjectList(Of OrganizationalRole)
            Dim Records As New GartaNiaObjectList(Of OrganizationalRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                ' The reader is assigned inside Try, so if opening fails dr stays Nothing and
                ' Finally skips Close.
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Organizational))
                ' The compiler picks the RolesLoadByType overload of FillProperties because dr has
                ' that static type.
                While dr.Read
                    ' The class built here, not the RoleType column, decides the type of each
                    ' object added.
                    Dim objectData As New OrganizationalRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Overload for the type-filtered lists. Unlike the single-role overload, it also sets
        ''' RoleId from the Id column.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Permission.Role, ByVal dr As RolesLoadByType)
            ObjectData.Description = dr.Description
            ObjectData.DisplayName = dr.Name
            ObjectData.RoleId = dr.Id
            ObjectData.IsPermissionLocked = dr.PermissionLocked
        End Sub

        ''' <summary>
        ''' Same shape as the type-filtered loaders, but Role_OrganizationalLoadAllAllowed takes the
        ''' provider's current UserId as its only input.
        ''' </summary>
        Public Overrides Function LoadAllAllowedOrganizationalRoles() As GartaNiaObjectList(Of OrganizationalRole)
            Dim Records As New GartaNiaObjectList(Of OrganizationalRole)
            Dim dr As OrganizationalRolesLoadAllAllowed = Nothing

            Try
                dr = New OrganizationalRolesLoadAllAllowed(OrganizationalRolesLoadAllAllowed_DR)
                While dr.Read
                    Dim objectData As New OrganizationalRole(DatabaseProvider)
                    ' Resolves to the OrganizationalRolesLoadAllAllowed overload, which maps the
                    ' same four fields as the type-filtered one.
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Same mapping as the RolesLoadByType overload. A separate overload is needed because each
        ''' wrapper is its own nested type with no shared interface.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Permission.Role, ByVal dr As OrganizationalRolesLoadAllAllowed)
            ObjectData.Description = dr.Description
            ObjectData.DisplayName = dr.Name
            ObjectData.RoleId = dr.Id
            ObjectData.IsPermissionLocked = dr.PermissionLocked
        End Sub

#Region "OrganizationalRolesLoadAllAllowed"

        ''' <summary>
        ''' Opens the connection before ExecuteReader and hands it to the reader. With
        ''' CommandBehavior.CloseConnection, closing the reader through the wrapper's Close also
        ''' closes this connection.
        ''' </summary>
        Private Function OrganizationalRolesLoadAllAllowed_DR() As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_OrganizationalLoadAllAllowed", conn)
            ' The user comes from the provider, so the same call can give different rows for
            ' different signed-in users of the provider.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Typed view over one row of Role_OrganizationalLoadAllAllowed. Each Integer field holds a
        ''' column ordinal, not a column value.
        ''' </summary>
        Private Class OrganizationalRolesLoadAllAllowed : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' Ordinals filled in by GetOrdinal and reused by the getters for every row the reader
            ''' moves to.
            ''' </summary>
            Private _Id As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _RoleType As Integer
            Private _PermissionLocked As Integer

            ''' <summary>
            ''' SqlDataReader.GetOrdinal throws IndexOutOfRangeException if the procedure stops
            ''' returning any of these five column names.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _RoleType = SQLDataReader.GetOrdinal("RoleType")
                _PermissionLocked = SQLDataReader.GetOrdinal("PermissionLocked")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            ''' <summary>
            ''' Exposed as a plain Integer; callers compare or cast it to Enums.RoleType themselves.
            ''' </summary>
            Public ReadOnly Property RoleType() As Integer
                Get
                    Return GetInteger(_RoleType)
                End Get
            End Property

            Public ReadOnly Property PermissionLocked() As Boolean
                Get
                    Return GetBoolean(_PermissionLocked)
                End Get
            End Property
        End Class

#End Region

        ''' <summary>
        ''' Each LoadAll...Roles method from here on has one shape: Role_SelectByType with a single
        ''' RoleType, one new instance of the matching class per row, filled by the RolesLoadByType
        ''' overload. The enum argument and the class built must be changed together.
        ''' </summary>
        Public Overrides Function LoadAllCustomSendToRoles() As GartaNiaObjectList(Of CustomSendToRole)
            Dim Records As New GartaNiaObjectList(Of CustomSendToRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                ' CustomSendTo roles come back without Functions. Among the list loaders, only
                ' LoadAllMetaformFieldRoles fills Functions row by row.
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.CustomSendTo))
                While dr.Read
                    Dim objectData As New CustomSendToRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' ProjectType rows become ProjectTypeRole objects, added in the order the procedure
        ''' returns them.
        ''' </summary>
        Public Overrides Function LoadAllProjectTypeRoles() As GartaNiaObjectList(Of ProjectTypeRole)
            Dim Records As New GartaNiaObjectList(Of ProjectTypeRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.ProjectType))
                While dr.Read
                    Dim objectData As New ProjectTypeRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' DocumentType rows become DocumentTypeRole objects. Id, name, description and lock flag
        ''' are the only fields set.
        ''' </summary>
        Public Overrides Function LoadAllDocumentTypeRoles() As GartaNiaObjectList(Of DocumentTypeRole)
            Dim Records As New GartaNiaObjectList(Of DocumentTypeRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.DocumentType))
                While dr.Read
                    Dim objectData As New DocumentTypeRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' DocumentFlowType rows become DocumentFlowTypeRole objects in procedure order.
        ''' </summary>
        Public Overrides Function LoadAllDocumentFlowTypeRoles() As GartaNiaObjectList(Of DocumentFlowTypeRole)
            Dim Records As New GartaNiaObjectList(Of DocumentFlowTypeRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.DocumentFlowType))
                While dr.Read
                    Dim objectData As New DocumentFlowTypeRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' The enum member and the class share the MailListNotificationAtArrival name; rows of that
        ''' type become MailListNotificationAtArrivalRole objects.
        ''' </summary>
        Public Overrides Function LoadAllMailListNotificationAtArrivalRoles() As GartaNiaObjectList(Of MailListNotificationAtArrivalRole)
            Dim Records As New GartaNiaObjectList(Of MailListNotificationAtArrivalRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.MailListNotificationAtArrival))
                While dr.Read
                    Dim objectData As New MailListNotificationAtArrivalRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' SavedSearch roles load without Functions, although LoadFunctionsInRole has a SavedSearch
        ''' branch for reading them separately.
        ''' </summary>
        Public Overrides Function LoadAllSavedSearchRoles() As GartaNiaObjectList(Of SavedSearchRole)
            Dim Records As New GartaNiaObjectList(Of SavedSearchRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.SavedSearch))
                While dr.Read
                    Dim objectData As New SavedSearchRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' SearchResultView roles load without Functions; LoadFunctionsInRole maps their links to
        ''' SearchResultViewFunction.
        ''' </summary>
        Public Overrides Function LoadAllSearchResultViewRoles() As GartaNiaObjectList(Of SearchResultViewRole)
            Dim Records As New GartaNiaObjectList(Of SearchResultViewRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.SearchResultView))
                While dr.Read
                    Dim objectData As New SearchResultViewRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Workflow roles have no branch in LoadFunctionsInRole, so only the role list itself is
        ''' loaded for them.
        ''' </summary>
        Public Overrides Function LoadAllWorkflowRoles() As GartaNiaObjectList(Of WorkflowRole)
            Dim Records As New GartaNiaObjectList(Of WorkflowRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Workflow))
                While dr.Read
                    Dim objectData As New WorkflowRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' FavouriteTab and FavouriteTabView are separate types, with separate enum members and
        ''' classes.
        ''' </summary>
        Public Overrides Function LoadAllFavouriteTabRoles() As GartaNiaObjectList(Of FavouriteTabRole)
            Dim Records As New GartaNiaObjectList(Of FavouriteTabRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.FavouriteTab))
                While dr.Read
                    Dim objectData As New FavouriteTabRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' FavouriteTabView rows become FavouriteTabViewRole objects in procedure order.
        ''' </summary>
        Public Overrides Function LoadAllFavouriteTabViewRoles() As GartaNiaObjectList(Of FavouriteTabViewRole)
            Dim Records As New GartaNiaObjectList(Of FavouriteTabViewRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.FavouriteTabView))
                While dr.Read
                    Dim objectData As New FavouriteTabViewRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Report rows become ReportRole objects. Neither Save nor LoadFunctionsInRole handles
        ''' functions for this type.
        ''' </summary>
        Public Overrides Function LoadAllReportRoles() As GartaNiaObjectList(Of ReportRole)
            Dim Records As New GartaNiaObjectList(Of ReportRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Report))
                While dr.Read
                    Dim objectData As New ReportRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' ExternalPublishSite roles load without Functions; LoadFunctionsInRole can read them
        ''' separately.
        ''' </summary>
        Public Overrides Function LoadAllExternalPublishSiteRoles() As GartaNiaObjectList(Of ExternalPublishSiteRole)
            Dim Records As New GartaNiaObjectList(Of ExternalPublishSiteRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.ExternalPublishSite))
                While dr.Read
                    Dim objectData As New ExternalPublishSiteRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' NoteProfile roles load without Functions; LoadFunctionsInRole maps their links to
        ''' NoteProfileFunction.
        ''' </summary>
        Public Overrides Function LoadAllNoteProfileRoles() As GartaNiaObjectList(Of NoteProfileRole)
            Dim Records As New GartaNiaObjectList(Of NoteProfileRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.NoteProfile))
                While dr.Read
                    Dim objectData As New NoteProfileRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Administrative roles listed here carry no Functions, although Save writes them. Use
        ''' LoadByRoleId with loadFunctions or call LoadFunctionsInRole to read them back.
        ''' </summary>
        Public Overrides Function LoadAllAdministrativeRoles() As GartaNiaObjectList(Of AdministrativeRole)
            Dim Records As New GartaNiaObjectList(Of AdministrativeRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Administrative))
                While dr.Read
                    Dim objectData As New AdministrativeRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Template roles listed here carry no Functions, even though Save writes links for this
        ''' type.
        ''' </summary>
        Public Overrides Function LoadAllTemplateRoles() As GartaNiaObjectList(Of TemplateRole)
            Dim Records As New GartaNiaObjectList(Of TemplateRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Template))
                While dr.Read
                    Dim objectData As New TemplateRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' AutomaticFileCreation rows become AutomaticFileCreationRole objects. LoadByRoleId has no
        ''' branch for this type and returns Nothing for such an id.
        ''' </summary>
        Public Overrides Function LoadAllAutomaticFileCreationRoles() As GartaNiaObjectList(Of AutomaticFileCreationRole)
            Dim Records As New GartaNiaObjectList(Of AutomaticFileCreationRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.AutomaticFileCreation))
                While dr.Read
                    Dim objectData As New AutomaticFileCreationRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Reads the function ids linked to a role and wraps each one in the Function subclass
        ''' chosen by the type argument. Ids that are undefined or obsolete in Enums.Function are
        ''' skipped.
        ''' </summary>
        Public Overrides Function LoadFunctionsInRole(ByVal roleId As Integer, _
                ByVal type As RoleType) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Function)
            Dim Records As New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Function)
            Dim dr As SelectByRoleId = Nothing

            Try
                ' Function_SelectByRoleId gets only the role id. The type argument decides just
                ' which Function subclass wraps each id, so a wrong type still returns that role's
                ' links under the wrong class.
                dr = New SelectByRoleId(SelectByRoleId_DR(roleId))
                While dr.Read
                    Try
                        ' Ids with no member in Enums.Function are skipped. Example: a stored
                        ' FunctionId that no enum member carries produces no entry.
                        If Not [Enum].IsDefined(GetType(GartaNia.Fundamentals.Enums.Function), dr.FunctionId) Then
                            Continue While
                        End If

                        Dim castedValue As Enums.Function = CType(dr.FunctionId, Enums.Function)
                        Dim obsoleteAttribute As ObsoleteAttribute = Nothing
                        ' When AttributeMethods.TryGetAttribute finds an ObsoleteAttribute on the
                        ' enum member, the row is skipped too. Marking a member Obsolete therefore
                        ' hides its stored links from every role loaded here.
                        If AttributeMethods.TryGetAttribute(Of ObsoleteAttribute, Enums.Function)(obsoleteAttribute, castedValue) Then
                            Continue While
                        End If

                        Dim obj As GartaNia.Fundamentals.Model.Permission.Function = Nothing
                        ' For a role type with no branch in this chain, obj stays Nothing, and
                        ' that Nothing is still added to the list.
                        If type = RoleType.Administrative Then
                            obj = New AdministrativeFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.Organizational Then
                            obj = New OrganizationalFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.Template Then
                            obj = New TemplateFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.CustomSendTo Then
                            obj = New CustomSendToFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.SavedSearch Then
                            obj = New SavedSearchFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.SearchResultView Then
                            obj = New SearchResultViewFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.AB Then
                            obj = New ABFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.ExternalPublishSite Then
                            obj = New ExternalPublishSiteFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.AutomaticFileCreation Then
                            obj = New AutomaticFileCreationFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.NoteProfile Then
                            obj = New NoteProfileFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.Agenda Then
                            obj = New AgendaFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        ElseIf type = RoleType.MetaformField Then
                            obj = New MetaformFieldFunction(DatabaseProvider, CType(dr.FunctionId, GartaNia.Fundamentals.Enums.Function))
                        End If

                        Records.Add(obj)
                    Catch ex As Exception
                        ' Exceptions raised while mapping one row are caught here and passed to
                        ' LogException.ThrowDebugExceptionFromClient with the provider, a fixed
                        ' message and the full ex.ToString text.
                        Global.GartaNia.Fundamentals.Model.Log.LogException.ThrowDebugExceptionFromClient(DatabaseProvider, "DEV say (70957): DebugException in LoadFunctionsInRole" & vbNewLine & ex.ToString, True)
                    End Try
                End While
            Finally
                ' Closing the wrapper ends the reader, and with it the connection opened in
                ' SelectByRoleId_DR.
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

#Region "SelectByRoleId"
        ''' <summary>
        ''' CloseConnection ties the connection's lifetime to the returned reader, so the caller
        ''' must close the wrapper to release it.
        ''' </summary>
        Private Function SelectByRoleId_DR(ByVal roleId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Function_SelectByRoleId", conn)
            cmd.Parameters.Add("@RoleId", SqlDbType.Int).Value = roleId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Private class SelectByRoleId"

        ''' <summary>
        ''' Single-column wrapper: FunctionId is the only column read from each row.
        ''' </summary>
        Private Class SelectByRoleId : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _FunctionId As Integer

            Protected Overrides Sub GetOrdinal()
                _FunctionId = SQLDataReader.GetOrdinal("FunctionId")
            End Sub

            Public ReadOnly Property FunctionId() As Integer
                Get
                    Return GetInteger(_FunctionId)
                End Get
            End Property
        End Class
#End Region

#End Region

#Region "RoleLoadById"
        ''' <summary>
        ''' Looks up one role by id through Role_SelectById; LoadByRoleId reads at most one row of
        ''' the result.
        ''' </summary>
        Private Function RoleLoadById_DR(ByVal roleId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_SelectById", conn)
            cmd.Parameters.Add("@Id", SqlDbType.Int).Value = roleId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Private class RoleLoadById"

        ''' <summary>
        ''' Has no Id ordinal, unlike the list wrappers, because the caller already holds the id.
        ''' </summary>
        Private Class RoleLoadById : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Name As Integer
            Private _Description As Integer
            Private _RoleType As Integer
            Private _PermissionLocked As Integer

            ''' <summary>
            ''' The four column names must match Role_SelectById's output exactly, or
            ''' SqlDataReader.GetOrdinal throws.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _RoleType = SQLDataReader.GetOrdinal("RoleType")
                _PermissionLocked = SQLDataReader.GetOrdinal("PermissionLocked")
            End Sub

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property RoleType() As Integer
                Get
                    Return GetInteger(_RoleType)
                End Get
            End Property

            Public ReadOnly Property PermissionLocked() As Boolean
                Get
                    Return GetBoolean(_PermissionLocked)
                End Get
            End Property
        End Class
#End Region

#End Region

        Private Function RolesLoadByType_DR(ByVal RoleType As Enums.RoleType) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_SelectByType", conn)
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = RoleType
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Private class RolesLoadByType"

        ''' <summary>
        ''' Shared by every type-filtered loader. Changing a column name in Role_SelectByType
        ''' affects all of them at once.
        ''' </summary>
        Private Class RolesLoadByType : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _RoleType As Integer
            Private _PermissionLocked As Integer

            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _RoleType = SQLDataReader.GetOrdinal("RoleType")
                _PermissionLocked = SQLDataReader.GetOrdinal("PermissionLocked")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property RoleType() As Integer
                Get
                    Return GetInteger(_RoleType)
                End Get
            End Property

            Public ReadOnly Property PermissionLocked() As Boolean
                Get
                    Return GetBoolean(_PermissionLocked)
                End Get
            End Property
        End Class

#End Region

        ''' <summary>
        ''' Runs the role-for-item search and then shortens each entry's path. The path prefix that
        ''' leads up to the queried item is replaced by that item's display name. The name and path
        ''' come from the item's own row when one is returned, and otherwise from the item's root
        ''' object.
        ''' </summary>
        Public Overrides Function LoadRolesForItem(ByVal searchQuery As RoleForItemSearchQuery) As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry)
            Dim res As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry)
            Dim dr As Role_LoadRolesForItem = Nothing

            Try
                ' All rows are read and the reader closed before any rewriting. The root-object
                ' lookups below therefore never run while this reader holds its connection.
                dr = New Role_LoadRolesForItem(Role_LoadRolesForItem_DR(searchQuery))
                While dr.Read()
                    Dim objectData As GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry = New GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry(DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Dim ouItemPath As String = Nothing
            Dim ouItemName As String = Nothing
            ' With no rows, nothing is rewritten and the empty list is returned.
            If res.Count > 0 Then
                ' Looks for the row that describes the queried item itself: the same record id and
                ' the same table id as the query.
                Dim obj As GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry = res.Where(Function(o) o.OuItemId = searchQuery.RecordId AndAlso o.TableId = searchQuery.TableId).FirstOrDefault()

                If Not obj Is Nothing Then
                    ouItemPath = obj.OuItemPath
                    ouItemName = obj.OuItemName

                    ' When that row has no item name, the name comes from the root object derived
                    ' from the query: its organization unit or its file.
                    If String.IsNullOrEmpty(ouItemName) Then
                        Dim rootObject As GartaNiaObject = GetRootObjectForSearchQuery(searchQuery)

                        If Not rootObject Is Nothing Then
                            ouItemName = rootObject.GetGartaNiaObjectDisplayName()
                        End If
                    End If

                    ' Rewrites every entry by replacing each occurrence of the item's path with
                    ' its name. Example: path R\A\B and name Bname turn an entry path R\A\B\C into
                    ' Bname\C. String.Replace is ordinal and case-sensitive, and each entry's
                    ' OuItemPath must not be Nothing.
                    If Not String.IsNullOrEmpty(ouItemPath) AndAlso
                            Not String.IsNullOrEmpty(ouItemName) Then
                        For Each mgtObject As GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry In res
                            mgtObject.OuItemPath = mgtObject.OuItemPath.Replace(ouItemPath, ouItemName)
                        Next
                    End If
                Else
                    ' No row matches the queried item, so both the name and the path are computed
                    ' from the root object instead.
                    Dim rootObject As GartaNiaObject = GetRootObjectForSearchQuery(searchQuery)

                    If Not rootObject Is Nothing Then
                        ouItemName = rootObject.GetGartaNiaObjectDisplayName()
                        ' The path comes from PathElement for the root object's id and node type;
                        ' the provider's PathElement must be a PathElement for this cast.
                        ouItemPath = DirectCast(DatabaseProvider.PathElement, PathElement).GetPathString(rootObject.GetGartaNiaObjectId(), rootObject.GetGartaNiaObjectNodeType(), False)

                        If Not String.IsNullOrEmpty(ouItemPath) AndAlso
                                Not String.IsNullOrEmpty(ouItemName) Then
                            ' TrimEnd removes every trailing backslash. R\A\ becomes R\A, so an
                            ' entry R\A\C turns into name\C and keeps its separator.
                            If ouItemPath.EndsWith("\") Then ouItemPath = ouItemPath.TrimEnd("\"c)

                            For Each mgtObject As GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry In res
                                mgtObject.OuItemPath = mgtObject.OuItemPath.Replace(ouItemPath, ouItemName)
                            Next
                        End If
                    End If
                End If
            End If

            Return res
        End Function

        ''' <summary>
        ''' Returns Nothing unless a positive root id can be derived from the query. Otherwise it
        ''' loads the object through LoadGartaniaObjectById, with the table id converted from the
        ''' node type.
        ''' </summary>
        Private Function GetRootObjectForSearchQuery(ByVal searchQuery As RoleForItemSearchQuery) As GartaNiaObject
            Dim result As GartaNiaObject = Nothing
            Dim rootObjectNodeType As NodeType
            Dim rootObjectId As Integer
            ' Both values are set through ByRef. A node type can come back set while the id is
            ' still 0, so only the id is checked.
            GetRootObjectDataForItemSearchQuery(searchQuery, rootObjectNodeType, rootObjectId)

            If rootObjectId > 0 Then
                result = GartaNiaObject.LoadGartaniaObjectById(DatabaseProvider, rootObjectId, Enums.Convert.NodeTypeToTableId(rootObjectNodeType, True))
            End If

            Return result
        End Function

        ''' <summary>
        ''' Derives the root node type and id from the query's table. Organization units and their
        ''' folders resolve to an organization unit. Files, file folders, documents, form folders
        ''' and form data resolve to a file. Both outputs start as None and 0, and any other TableId
        ''' leaves them that way.
        ''' </summary>
        Private Sub GetRootObjectDataForItemSearchQuery(ByVal searchQuery As RoleForItemSearchQuery, ByRef rootObjectNodeType As NodeType, ByRef rootObjectId As Integer)
            rootObjectNodeType = NodeType.None
            rootObjectId = 0
            Select Case searchQuery.TableId
                Case Enums.TableId.OrganizationUnit
                    rootObjectNodeType = NodeType.OrganizationUnit 'nodetype.OrganizationUnit
                    ' An organization unit is its own root, so the record id is used directly.
                    rootObjectId = searchQuery.RecordId
                Case Enums.TableId.OUFolder
                    rootObjectNodeType = NodeType.OrganizationUnit 'nodetype.OrganizationUnit
                    ' If the folder cannot be loaded, the method exits with the node type already
                    ' set but the id still 0, which GetRootObjectForSearchQuery treats as no root.
                    Dim ouFolder As Model.OUFolder = Model.OUFolder.LoadById(DatabaseProvider, searchQuery.RecordId, False)
                    If ouFolder Is Nothing Then
                        Exit Sub
                    Else
                        rootObjectId = ouFolder.OUId
                    End If
                Case Enums.TableId.File
                    rootObjectNodeType = NodeType.File 'nodetype.File
                    ' A file is its own root, so the record id is used directly.
                    rootObjectId = searchQuery.RecordId
                Case Enums.TableId.FileFolder
                    rootObjectNodeType = NodeType.File 'nodetype.File
                    Dim fileFolder As Model.FileFolder = Model.FileFolder.LoadById(DatabaseProvider, searchQuery.RecordId, False)
                    If fileFolder Is Nothing Then
                        Exit Sub
                    Else
                        rootObjectId = fileFolder.FileId
                    End If
                Case Enums.TableId.Document
                    rootObjectNodeType = NodeType.File 'nodetype.File
                    ' The seven False flags are passed straight to Document.LoadById; only FileId
                    ' is used from the result.
                    Dim document As Model.Document = Model.Document.LoadById(DatabaseProvider, searchQuery.RecordId, False, False, False, False, False, False, False)
                    If document Is Nothing Then
                        Exit Sub
                    Else
                        rootObjectId = document.FileId
                    End If
                Case Enums.TableId.WFForm
                    rootObjectNodeType = NodeType.File 'nodetype.File
                    ' The form folder's FileId becomes the root. A failed load exits with id 0.
                    Dim wfForm As Model.WFForm.FormFolder = Model.WFForm.FormFolder.LoadById(DatabaseProvider, searchQuery.RecordId)
                    If wfForm Is Nothing Then
                        Exit Sub
                    Else
                        rootObjectId = wfForm.FileId
                    End If
                Case Enums.TableId.FormData
                    rootObjectNodeType = NodeType.File 'nodetype.File
                    ' Same pattern as the cases above with the test reversed: loaded form data
                    ' gives its FileId, otherwise the method exits with id 0.
                    Dim wfFormData As Model.WFForm.FormData = Model.WFForm.FormData.LoadById(DatabaseProvider, searchQuery.RecordId, False)
                    If Not wfFormData Is Nothing Then
                        rootObjectId = wfFormData.FileId
                    Else
                        Exit Sub
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Maps one Role_LoadRolesForItem row into a search entry. The nested Role is always built
        ''' as an OrganizationalRole with only its id, name and description set, whatever type the
        ''' row holds.
        ''' </summary>
        Private Sub FillProperties(ByVal objectData As GartaNia.Fundamentals.Model.Permission.RoleForItemSearchEntry, ByVal dr As Role_LoadRolesForItem)
            ' The integer column is cast straight to RoleForItemSearchQueryType without a range
            ' check.
            objectData.Type = CType(dr.Type, RoleForItemSearchQueryType)
            objectData.AssignedToId = dr.GroupUserId

            objectData.AssignedToName = dr.GroupUserName

            objectData.CreatedById = dr.CreatedBy

            ' A CreatedBy of 0 or less is shown with the fixed name Gartania Administrator instead
            ' of the CreatedByName column.
            If (dr.CreatedBy > 0) Then
                objectData.CreatedByName = dr.CreatedByName
            Else
                objectData.CreatedByName = "Gartania Administrator"
            End If

            objectData.Role = New OrganizationalRole(Me.DatabaseProvider)
            objectData.Role.RoleId = dr.RoleId
            objectData.Role.DisplayName = dr.RoleName
            objectData.Role.Description = dr.RoleDescription
            objectData.RecordsCount = dr.RecordsCount

            ' TableId and RecordId identify the item the row belongs to; LoadRolesForItem compares
            ' them with the query to find the item's own row.
            objectData.TableId = CType(dr.TableId, TableId)
            objectData.OuItemId = dr.RecordId
            ' This raw path is what LoadRolesForItem later shortens with String.Replace.
            objectData.OuItemPath = dr.PathToRootFolder
        End Sub

        ''' <summary>
        ''' Runs the search on ConnectionStringWithDecupleTimeOut with a CommandTimeout of 600
        ''' seconds, well above the SqlCommand default of 30.
        ''' </summary>
        Private Function Role_LoadRolesForItem_DR(ByVal searchQuery As RoleForItemSearchQuery) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionStringWithDecupleTimeOut)
            Dim cmd As New SqlCommand("Role_LoadRolesForItem", conn) With {
                .CommandTimeout = 600
            }
            ' The enum is sent as its integer. The list filters that follow travel as
            ' NVarChar(500) strings taken from the query object.
            cmd.Parameters.Add("@type", SqlDbType.Int).Value = CInt(searchQuery.Type)
            cmd.Parameters.Add("@CreatedByUserIdList", SqlDbType.NVarChar, 500).Value = searchQuery.CreatedByUserIdString
            cmd.Parameters.Add("@roleIdList", SqlDbType.NVarChar, 500).Value = searchQuery.RoleIdString
            cmd.Parameters.Add("@recordId", SqlDbType.Int).Value = searchQuery.RecordId
            cmd.Parameters.Add("@tableId", SqlDbType.Int).Value = searchQuery.TableId
            cmd.Parameters.Add("@ShowRolesForSubitems", SqlDbType.Bit).Value = searchQuery.ShowRolesForSubitems
            ' Paging: ItemsPerPage and PageIndex go to the procedure, and PageIndex is sent under
            ' the name @pageNumber.
            cmd.Parameters.Add("@itemsPerPage", SqlDbType.Int).Value = searchQuery.ItemsPerPage
            cmd.Parameters.Add("@pageNumber", SqlDbType.Int).Value = searchQuery.PageIndex
            cmd.Parameters.Add("@loadFullLog", SqlDbType.Bit).Value = searchQuery.LoadFullLog
            ' The current user comes from the provider, not from the query, so the same query can
            ' give different rows per provider user.
            cmd.Parameters.Add("@CurrentUserId", SqlDbType.Int).Value = Me.DatabaseProvider.UserId
            cmd.Parameters.Add("@itemTableIdList", SqlDbType.NVarChar, 500).Value = searchQuery.ItemTableIdString
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Private class Role_LoadRolesForItem"
        ''' <summary>
        ''' Wrapper for the search rows. Its Integer fields hold the ordinals of fifteen named
        ''' columns.
        ''' </summary>
        Private Class Role_LoadRolesForItem : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Type As Integer
            Private _GroupUserName As Integer
            Private _GroupUserId As Integer
            Private _RoleId As Integer
            Private _RoleName As Integer
            Private _RoleDescription As Integer
            Private _RoleRoleType As Integer
            Private _TableId As Integer
            Private _RecordId As Integer
            Private _CreatedBy As Integer
            Private _CreatedByName As Integer
            Private _Created As Integer
            Private _PathToRootFolder As Integer
            Private _RowNumber As Integer
            Private _RecordsCount As Integer
            ''' <summary>
            ''' Every one of these names must appear in the result set, or SqlDataReader.GetOrdinal
            ''' throws and the search fails before its first row.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _Type = SQLDataReader.GetOrdinal("Type")
                _GroupUserName = SQLDataReader.GetOrdinal("GroupUserName")
                _GroupUserId = SQLDataReader.GetOrdinal("GroupUserId")
                _RoleId = SQLDataReader.GetOrdinal("RoleId")
                _RoleName = SQLDataReader.GetOrdinal("RoleName")
                _RoleDescription = SQLDataReader.GetOrdinal("RoleDescription")
                _RoleRoleType = SQLDataReader.GetOrdinal("RoleRoleType")
                _TableId = SQLDataReader.GetOrdinal("TableId")
                _RecordId = SQLDataReader.GetOrdinal("RecordId")

                _Created = SQLDataReader.GetOrdinal("Created")
                _CreatedBy = SQLDataReader.GetOrdinal("CreatedBy")
                _CreatedByName = SQLDataReader.GetOrdinal("CreatedByName")
                _PathToRootFolder = SQLDataReader.GetOrdinal("PathToRootFolder")
                _RowNumber = SQLDataReader.GetOrdinal("RowNumber")
                _RecordsCount = SQLDataReader.GetOrdinal("RecordsCount")
            End Sub


            Public ReadOnly Property Type As Integer
                Get
                    Return GetInteger(_Type)
                End Get
            End Property

            Public ReadOnly Property GroupUserName As String
                Get
                    Return GetString(_GroupUserName)
                End Get
            End Property

            Public ReadOnly Property GroupUserId As Integer
                Get
                    Return GetInteger(_GroupUserId)
                End Get
            End Property

            Public ReadOnly Property RoleId As Integer
                Get
                    Return GetInteger(_RoleId)
                End Get
            End Property

            Public ReadOnly Property RoleName As String
                Get
                    Return GetString(_RoleName)
                End Get
            End Property

            Public ReadOnly Property RoleDescription As String
                Get
                    Return GetString(_RoleDescription)
                End Get
            End Property

            Public ReadOnly Property RoleRoleType As Integer
                Get
                    Return GetInteger(_RoleRoleType)
                End Get
            End Property

            Public ReadOnly Property TableId As Integer
                Get
                    Return GetInteger(_TableId)
                End Get
            End Property

            Public ReadOnly Property RecordId As Integer
                Get
                    Return GetInteger(_RecordId)
                End Get
            End Property

            Public ReadOnly Property Created As Date
                Get
                    Return GetDateTime(_Created)
                End Get
            End Property

            Public ReadOnly Property CreatedBy As Integer
                Get
                    Return GetInteger(_CreatedBy)
                End Get
            End Property

            Public ReadOnly Property CreatedByName As String
                Get
                    Return GetString(_CreatedByName)
                End Get
            End Property

            Public ReadOnly Property PathToRootFolder As String
                Get
                    Return GetString(_PathToRootFolder)
                End Get
            End Property

            Public ReadOnly Property RowNumber As Integer
                Get
                    Return GetInteger(_RowNumber)
                End Get
            End Property


            Public ReadOnly Property RecordsCount As Integer
                Get
                    Return GetInteger(_RecordsCount)
                End Get
            End Property

        End Class


#End Region

        ''' <summary>
        ''' Sends a role id and a name to Role_CheckName and turns the procedure's return value into
        ''' a Boolean: 0 gives False, any other integer gives True.
        ''' </summary>
        Public Overrides Function CheckName(ByVal roleId As Integer, ByVal name As String) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_CheckName", conn)
            cmd.Parameters.Add("@roleId", SqlDbType.Int).Value = roleId
            ' The name parameter is NVarChar with size 50, the same size Save uses for @Name.
            cmd.Parameters.Add("@name", SqlDbType.NVarChar, 50).Value = name
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            ' Read after Close: the return value is already filled in once ExecuteNonQuery has
            ' finished.
            Dim result As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            ' Dispose is reached only on success; when the call throws, Finally has still closed
            ' the connection.
            conn.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Runs the same procedure as AddFunction, but this public signature takes functionId
        ''' first. Swapping the arguments would link the wrong ids without any error here.
        ''' </summary>
        Public Overrides Sub SaveFunction(ByVal functionId As Integer, ByVal roleId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_AddFunction", conn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@RoleId", SqlDbType.Int).Value = roleId
            cmd.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Counterpart of SaveFunction using Role_RemoveFunction, with the same order: function id
        ''' first, then role id.
        ''' </summary>
        Public Overrides Sub RemoveFunction(ByVal functionId As Integer, ByVal roleId As Integer)
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_RemoveFunction", conn)
            cmd.CommandType = CommandType.StoredProcedure
            cmd.Parameters.Add("@RoleId", SqlDbType.Int).Value = roleId
            cmd.Parameters.Add("@FunctionId", SqlDbType.Int).Value = functionId
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Same return-value pattern as CheckName, using Role_CheckDependence: a non-zero return
        ''' becomes True and zero becomes False.
        ''' </summary>
        Public Overrides Function CheckDependence(ByVal roleId As Integer) As Boolean
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_CheckDependence", conn)
            cmd.Parameters.Add("@roleId", SqlDbType.Int).Value = roleId
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            Try
                conn.Open()
                cmd.ExecuteNonQuery()
            Finally
                conn.Close()
            End Try
            ' Read after Close, as in CheckName; Dispose below runs only when the call succeeded.
            Dim result As Boolean = CBool(cmd.Parameters("@ReturnId").Value)
            conn.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' AB roles are listed without Functions, although Save writes them and LoadByRoleId can
        ''' read them back.
        ''' </summary>
        Public Overrides Function LoadAllABRoles() As GartaNiaObjectList(Of ABRole)
            Dim Records As New GartaNiaObjectList(Of ABRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.AB))
                While dr.Read
                    Dim objectData As New ABRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' ExplorerView rows become ExplorerViewRole objects. LoadFunctionsInRole has no branch for
        ''' this type.
        ''' </summary>
        Public Overrides Function LoadAllExplorerViewRoles() As GartaNiaObjectList(Of ExplorerViewRole)
            Dim Records As New GartaNiaObjectList(Of ExplorerViewRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.ExplorerView))
                While dr.Read
                    Dim objectData As New ExplorerViewRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' SharedLML rows become SharedLMLRole objects in procedure order.
        ''' </summary>
        Public Overrides Function LoadAllSharedLMLRoles() As GartaNiaObjectList(Of SharedLMLRole)
            Dim records As GartaNiaObjectList(Of SharedLMLRole) = New GartaNiaObjectList(Of SharedLMLRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.SharedLML))
                While dr.Read
                    Dim objectData As SharedLMLRole = New SharedLMLRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return records
        End Function

        ''' <summary>
        ''' Favourite is a separate type from FavouriteTab and FavouriteTabView and has its own
        ''' class.
        ''' </summary>
        Public Overrides Function LoadAllFavouriteRoles() As GartaNiaObjectList(Of FavouriteRole)
            Dim res As GartaNiaObjectList(Of FavouriteRole) = New GartaNiaObjectList(Of FavouriteRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Favourite))
                While dr.Read
                    Dim objectData As FavouriteRole = New FavouriteRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Subject rows become SubjectRole objects with the four basic fields only.
        ''' </summary>
        Public Overrides Function LoadAllSubjectRoles() As GartaNiaObjectList(Of SubjectRole)
            Dim res As GartaNiaObjectList(Of SubjectRole) = New GartaNiaObjectList(Of SubjectRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Subject))
                While dr.Read
                    Dim objectData As SubjectRole = New SubjectRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Account rows become AccountRole objects with the four basic fields only.
        ''' </summary>
        Public Overrides Function LoadAllAccountRoles() As GartaNiaObjectList(Of AccountRole)
            Dim res As GartaNiaObjectList(Of AccountRole) = New GartaNiaObjectList(Of AccountRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Account))
                While dr.Read
                    Dim objectData As AccountRole = New AccountRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' The enum member is DocumentBoxSender while the class is DocumentBoxSenderSystemRole;
        ''' both must be kept in step.
        ''' </summary>
        Public Overrides Function LoadAllDocumentBoxSenderSystemRoles() As GartaNiaObjectList(Of DocumentBoxSenderSystemRole)
            Dim res As GartaNiaObjectList(Of DocumentBoxSenderSystemRole) = New GartaNiaObjectList(Of DocumentBoxSenderSystemRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.DocumentBoxSender))
                While dr.Read
                    Dim objectData As DocumentBoxSenderSystemRole = New DocumentBoxSenderSystemRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' The enum member DigitalPostSender maps to DigitalPostSenderSystemRole.
        ''' </summary>
        Public Overrides Function LoadAllDigitalPostSenderSystemRoles() As GartaNiaObjectList(Of DigitalPostSenderSystemRole)
            Dim res As GartaNiaObjectList(Of DigitalPostSenderSystemRole) = New GartaNiaObjectList(Of DigitalPostSenderSystemRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.DigitalPostSender))
                While dr.Read
                    Dim objectData As DigitalPostSenderSystemRole = New DigitalPostSenderSystemRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' The enum member DigitalPostReceiver maps to DigitalPostReceiverSystemRole.
        ''' </summary>
        Public Overrides Function LoadAllDigitalPostReceiverSystemRoles() As GartaNiaObjectList(Of DigitalPostReceiverSystemRole)
            Dim res As GartaNiaObjectList(Of DigitalPostReceiverSystemRole) = New GartaNiaObjectList(Of DigitalPostReceiverSystemRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.DigitalPostReceiver))
                While dr.Read
                    Dim objectData As DigitalPostReceiverSystemRole = New DigitalPostReceiverSystemRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' MailingList and MailingListDistribute are separate types, each loaded by its own method.
        ''' </summary>
        Public Overrides Function LoadAllMailingListRoles() As GartaNiaObjectList(Of MailingListRole)
            Dim res As GartaNiaObjectList(Of MailingListRole) = New GartaNiaObjectList(Of MailingListRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.MailingList))
                While dr.Read
                    Dim objectData As MailingListRole = New MailingListRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' MailingListDistribute rows become MailingListDistributeRole objects in procedure order.
        ''' </summary>
        Public Overrides Function LoadAllMailingListDistributeRoles() As GartaNiaObjectList(Of MailingListDistributeRole)
            Dim res As GartaNiaObjectList(Of MailingListDistributeRole) = New GartaNiaObjectList(Of MailingListDistributeRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.MailingListDistribute))
                While dr.Read
                    Dim objectData As MailingListDistributeRole = New MailingListDistributeRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' The only list loader that fills Functions. Each row with a positive RoleId triggers
        ''' LoadFunctionsInRole, which opens an extra connection while this reader stays open.
        ''' Example: five metaform field roles mean six connections in all.
        ''' </summary>
        Public Overrides Function LoadAllMetaformFieldRoles() As GartaNiaObjectList(Of MetaformFieldRole)
            Dim res As GartaNiaObjectList(Of MetaformFieldRole) = New GartaNiaObjectList(Of MetaformFieldRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.MetaformField))
                While dr.Read
                    Dim objectData As MetaformFieldRole = New MetaformFieldRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    ' Rows with RoleId 0 or less skip the function query.
                    If (objectData.RoleId > 0) Then
                        objectData.Functions = LoadFunctionsInRole(objectData.RoleId, objectData.RoleType)
                    End If

                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' The enum member OrganizationalRole maps to the class OrganizationalRoleRole, not to
        ''' OrganizationalRole.
        ''' </summary>
        Public Overrides Function LoadAllOrganizationalRoleRoles() As GartaNiaObjectList(Of OrganizationalRoleRole)
            Dim res As GartaNiaObjectList(Of OrganizationalRoleRole) = New GartaNiaObjectList(Of OrganizationalRoleRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.OrganizationalRole))
                While dr.Read
                    Dim objectData As OrganizationalRoleRole = New OrganizationalRoleRole(Me.DatabaseProvider)
                    FillProperties(objectData, dr)
                    res.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Loads every role of every type through Role_SelectAll and lets Role.CreateByRoleType
        ''' choose the class for each row.
        ''' </summary>
        Public Overrides Function LoadAll() As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role)
            Dim res As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role) = New GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Permission.Role)
            Dim dr As RolesLoadAll = Nothing

            Try
                dr = New RolesLoadAll(RolesLoadAll_DR())
                While dr.Read
                    Dim intType As Integer = dr.RoleType
                    ' Stored types not defined in the enum become -1. Example: a stored 999 is
                    ' passed to CreateByRoleType as -1.
                    Dim roleType As Enums.RoleType = CType(-1, Enums.RoleType)

                    If [Enum].IsDefined(GetType(Enums.RoleType), intType) Then
                        roleType = CType(intType, Enums.RoleType)
                    End If

                    Dim objectData As GartaNia.Fundamentals.Model.Permission.Role = GartaNia.Fundamentals.Model.Permission.Role.CreateByRoleType(DatabaseProvider, roleType)

                    ' Rows for which CreateByRoleType returns Nothing are dropped, so the list can
                    ' be shorter than the number of rows read.
                    If Not objectData Is Nothing Then
                        FillLoadAllProperties(objectData, dr)
                        res.Add(objectData)
                    End If
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return res
        End Function

        ''' <summary>
        ''' Same four fields as the FillProperties list overloads, for the RolesLoadAll wrapper.
        ''' </summary>
        Private Sub FillLoadAllProperties(ByVal objectData As GartaNia.Fundamentals.Model.Permission.Role, ByVal dr As RolesLoadAll)
            objectData.Description = dr.Description
            objectData.DisplayName = dr.Name
            objectData.RoleId = dr.Id
            objectData.IsPermissionLocked = dr.PermissionLocked
        End Sub

        ''' <summary>
        ''' Takes no parameters. The reader owns the connection through CloseConnection.
        ''' </summary>
        Private Function RolesLoadAll_DR() As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_SelectAll", conn)
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

#Region "Private class RolesLoadAll"

        ''' <summary>
        ''' Same five columns as RolesLoadByType, resolved against the Role_SelectAll result.
        ''' </summary>
        Private Class RolesLoadAll : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _RoleType As Integer
            Private _PermissionLocked As Integer

            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _RoleType = SQLDataReader.GetOrdinal("RoleType")
                _PermissionLocked = SQLDataReader.GetOrdinal("PermissionLocked")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property RoleType() As Integer
                Get
                    Return GetInteger(_RoleType)
                End Get
            End Property

            Public ReadOnly Property PermissionLocked() As Boolean
                Get
                    Return GetBoolean(_PermissionLocked)
                End Get
            End Property
        End Class
#End Region

        ''' <summary>
        ''' Every Agenda role, with no filter beyond the type. LoadAllowedAgendaRoles below sends a
        ''' committee and a user to a different procedure.
        ''' </summary>
        Public Overrides Function LoadAllAgendaRoles() As GartaNiaObjectList(Of AgendaRole)
            Dim Records As New GartaNiaObjectList(Of AgendaRole)
            Dim dr As RolesLoadByType = Nothing

            Try
                dr = New RolesLoadByType(RolesLoadByType_DR(RoleType.Agenda))
                While dr.Read
                    Dim objectData As New AgendaRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Unlike OrganizationalRolesLoadAllAllowed, the user id comes from the caller and not from
        ''' the provider, so the caller chooses whose allowed roles are loaded.
        ''' </summary>
        Public Overrides Function LoadAllowedAgendaRoles(ByVal commiteeId As Integer, ByVal userId As Integer) As GartaNiaObjectList(Of AgendaRole)
            Dim Records As New GartaNiaObjectList(Of AgendaRole)
            Dim dr As RolesLoadAllowedAgendaRoles = Nothing

            Try
                dr = New RolesLoadAllowedAgendaRoles(RolesLoadAllowedAgendaRoles_DR(commiteeId, userId))
                While dr.Read
                    Dim objectData As New AgendaRole(DatabaseProvider)
                    FillProperties(objectData, dr)
                    Records.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try

            Return Records
        End Function

        ''' <summary>
        ''' Maps the same four fields as the other list overloads, for the agenda wrapper type.
        ''' </summary>
        Private Sub FillProperties(ByVal ObjectData As GartaNia.Fundamentals.Model.Permission.Role, ByVal dr As RolesLoadAllowedAgendaRoles)
            ObjectData.Description = dr.Description
            ObjectData.DisplayName = dr.Name
            ObjectData.RoleId = dr.Id
            ObjectData.IsPermissionLocked = dr.PermissionLocked
        End Sub

        Private Function RolesLoadAllowedAgendaRoles_DR(ByVal committeeId As Integer, ByVal userId As Integer) As SqlDataReader
            Dim conn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("Role_AgendaLoadAllAllowed", conn)
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            cmd.Parameters.Add("@CommiteeId", SqlDbType.Int).Value = committeeId
            cmd.CommandType = CommandType.StoredProcedure
            conn.Open()
            Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' Same five columns as RolesLoadByType, read from Role_AgendaLoadAllAllowed; a missing
        ''' name throws from SqlDataReader.GetOrdinal.
        ''' </summary>
        Private Class RolesLoadAllowedAgendaRoles : Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _Id As Integer
            Private _Name As Integer
            Private _Description As Integer
            Private _RoleType As Integer
            Private _PermissionLocked As Integer

            Protected Overrides Sub GetOrdinal()
                _Id = SQLDataReader.GetOrdinal("Id")
                _Name = SQLDataReader.GetOrdinal("Name")
                _Description = SQLDataReader.GetOrdinal("Description")
                _RoleType = SQLDataReader.GetOrdinal("RoleType")
                _PermissionLocked = SQLDataReader.GetOrdinal("PermissionLocked")
            End Sub

            Public ReadOnly Property Id() As Integer
                Get
                    Return GetInteger(_Id)
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return GetString(_Name)
                End Get
            End Property

            Public ReadOnly Property Description() As String
                Get
                    Return GetString(_Description)
                End Get
            End Property

            Public ReadOnly Property RoleType() As Integer
                Get
                    Return GetInteger(_RoleType)
                End Get
            End Property

            Public ReadOnly Property PermissionLocked() As Boolean
                Get
                    Return GetBoolean(_PermissionLocked)
                End Get
            End Property
        End Class

    End Class

End Namespace
