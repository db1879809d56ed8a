' Stores and retrieves explorer views in SQL Server through stored procedures, and implements the
' abstract ExplorerView provider contract it inherits. Each load method gets a data reader from a
' private _DR helper and wraps it in the matching nested stored-procedure class, which resolves
' column ordinals. It then copies each row into a new model object through the FillProperties
' overload that the wrapper type selects. The list-returning loads sort their result by
' DisplayName. Save writes the view row and then reconciles its column descriptors, while IsInUse
' and IsUsedByNodes report whether a view is still referenced.
Imports System.ComponentModel
Imports GartaNia.Fundamentals.Enums
Imports Microsoft.Data.SqlClient
Imports GartaNia.Fundamentals.Model.Explorers
Imports GartaNia.Fundamentals.Model.Preferences
Imports GartaNia.Fundamentals.Model.Setting

Namespace Model.Providers.Database.Explorers
    ''' <summary>
    ''' All database access goes through DatabaseProvider, which supplies both the connection string
    ''' and the current user id, so an instance acts for whichever user that provider holds. No
    ''' connection is kept between calls: every public method opens and closes its own
    ''' SqlConnection.
    ''' </summary>
    Public Class ExplorerView
        Inherits Model.Providers.Explorers.ExplorerView

        ''' <summary>
        ''' The provider is stored by the base class; DatabaseProvider casts it back each time it is
        ''' needed rather than keeping a second field.
        ''' </summary>
        Public Sub New(Provider As Provider)
            MyBase.New(Provider)
        End Sub

        ''' <summary>
        ''' Narrows the inherited Provider to this namespace's database Provider so
        ''' ConnectionString, UserId and ExplorerColumnDescriptor are reachable; DirectCast throws
        ''' InvalidCastException if the instance was built with a provider of any other type.
        ''' </summary>
        Private ReadOnly Property DatabaseProvider As Provider
            Get
                Return DirectCast(Provider, Provider)
            End Get
        End Property

        ''' <summary>
        ''' Asks ExplorerView_CheckName to judge a name for the given view id and turns the
        ''' procedure's integer RETURN value into the Boolean result. The id is passed so the
        ''' procedure can tell which view the name belongs to.
        ''' </summary>
        Public Overrides Function CheckName(explorerViewId As Integer, name As String) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_CheckName", cn)

            ' The view id goes in as a plain Int; nothing here treats zero or negative ids
            ' differently, so any such meaning lives in the procedure.
            cmd.Parameters.Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
            ' The name parameter is sized to 255 characters here, while Save sends names with a
            ' size of 50, so a name accepted by this check can still be cut to 50 characters when
            ' saved.
            cmd.Parameters.Add("@Name", SqlDbType.NVarChar, 255).Value = name
            ' A ReturnValue parameter captures the integer from the procedure's RETURN statement;
            ' it only holds a value after the command has executed.
            cmd.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            cmd.CommandType = CommandType.StoredProcedure
            Try
                cn.Open()
                ' ExecuteNonQuery is used because only the return value matters; any result set
                ' the procedure produces is discarded.
                cmd.ExecuteNonQuery()
            Finally
                ' Closing in Finally releases the connection even when Open or ExecuteNonQuery
                ' throws; the exception still propagates to the caller and the result below is
                ' never read.
                cn.Close()
            End Try
            ' The return parameter is still readable after the connection is closed. CType of an
            ' Integer to Boolean maps 0 to False and any other value to True, so a RETURN of 1 or
            ' -1 both yield True.
            Dim retVal As Boolean = CType(cmd.Parameters("@ReturnId").Value, Boolean)
            ' Dispose is reached only on the success path; when an exception escapes, the Finally
            ' block above has already closed the connection.
            cn.Dispose()
            Return retVal
        End Function

        ''' <summary>
        ''' Deletes one view by id through ExplorerView_Delete, passing the current user id
        ''' alongside it. No return value is read, so the caller learns of failure only through an
        ''' exception, which escapes after the connection is closed.
        ''' </summary>
        Public Overrides Sub Delete(explorerViewId As Integer)
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_Delete", cn)

            Try
                cmd.Parameters.Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
                ' The user id comes from the provider, not from the caller, so every delete is
                ' attributed to the provider's current user.
                cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
            Finally
                cn.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Returns the view built from the row ExplorerView_LoadById returns, or Nothing when the
        ''' procedure returns no rows. If several rows come back, each is built and loaded in turn
        ''' and the last one read is returned.
        ''' </summary>
        Public Overrides Function LoadById(explorerViewId As Integer, loadColumnData As Boolean) As Model.Explorers.ExplorerView
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadById = Nothing
            Dim retVal As Model.Explorers.ExplorerView = Nothing

            Try
                ' The _DR helper opens the connection and returns a reader that owns it; wrapping
                ' it gives typed, ordinal-based access to the row.
                dr = New ExplorerView_LoadById(ExplorerView_LoadById_DR(explorerViewId))
                While dr.Read
                    ' A fresh model object is created through the ExplorerView factory for every
                    ' row, bound to the same database provider.
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' Overload resolution on the wrapper type picks the LoadById version of
                    ' FillProperties.
                    FillProperties(retVal, dr, loadColumnData)
                    explorerViews.Add(retVal)
                End While
            Finally
                ' The null-conditional call covers a failure inside ExplorerView_LoadById_DR or
                ' the wrapper constructor, where dr is still Nothing; otherwise closing the
                ' wrapper ends the reader.
                dr?.Close()
            End Try
            ' retVal is Nothing here only when the loop body never ran.
            Return retVal
        End Function

        ''' <summary>
        ''' Loads every view of the given type that the procedure returns for a node type,
        ''' optionally filtered by permissions for the current user, and returns them sorted by
        ''' DisplayName. An empty result gives an empty list, not Nothing.
        ''' </summary>
        Public Overrides Function LoadByNodeType(type As Model.Explorers.ExplorerView.ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean, loadColumnData As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadByNodeType = Nothing
            Dim retVal As Model.Explorers.ExplorerView = Nothing

            Try
                ' checkPermissions is forwarded as a bit, and the current user id is always sent,
                ' whether or not permissions are checked.
                dr = New ExplorerView_LoadByNodeType(ExplorerView_LoadByNodeType_DR(type, nodeType, checkPermissions, DatabaseProvider.UserId))
                While dr.Read
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' With loadColumnData True, this issues one extra column-descriptor query per
                    ' row while the reader is still open.
                    FillProperties(retVal, dr, loadColumnData)
                    explorerViews.Add(retVal)
                End While
            Finally
                dr?.Close()
            End Try
            ' Sorting happens after the reader is closed, so the order from the procedure does not
            ' matter to callers.
            explorerViews.Sort("DisplayName", ListSortDirection.Ascending)
            Return explorerViews
        End Function

        ''' <summary>
        ''' Same query and sorting as LoadByNodeType, but FillProperties always gets False, so no
        ''' column descriptors are loaded and Columns is left as the factory created it.
        ''' </summary>
        Public Overrides Function LoadByNodeTypeWithoutColumnData(type As Model.Explorers.ExplorerView.ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadByNodeType = Nothing
            Dim retVal As Model.Explorers.ExplorerView

            Try
                dr = New ExplorerView_LoadByNodeType(ExplorerView_LoadByNodeType_DR(type, nodeType, checkPermissions, DatabaseProvider.UserId))
                While dr.Read
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' Passing False skips the per-row ExplorerColumnDescriptor query, which is the
                    ' only difference from LoadByNodeType.
                    FillProperties(retVal, dr, False)
                    explorerViews.Add(retVal)
                End While
            Finally
                dr?.Close()
            End Try
            explorerViews.Sort("DisplayName", ListSortDirection.Ascending)
            Return explorerViews
        End Function

        ''' <summary>
        ''' Loads views of one type through ExplorerView_LoadByType, passing the current user id
        ''' plus flags for the permission check and for including shared views, and returns them
        ''' sorted by DisplayName.
        ''' </summary>
        Public Overrides Function LoadByType(type As Model.Explorers.ExplorerView.ExplorerViewType, checkPermissions As Boolean, loadShared As Boolean, loadColumnData As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadByType = Nothing
            Dim retVal As Model.Explorers.ExplorerView

            Try
                ' loadShared travels as the fourth helper argument, after userId; the helper binds
                ' parameters by name, so only the argument order here must line up with the
                ' helper's signature.
                dr = New ExplorerView_LoadByType(ExplorerView_LoadByType_DR(type, checkPermissions, DatabaseProvider.UserId, loadShared))
                While dr.Read
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' Column descriptors are loaded per row only when loadColumnData is True.
                    FillProperties(retVal, dr, loadColumnData)
                    explorerViews.Add(retVal)
                End While
            Finally
                dr?.Close()
            End Try
            explorerViews.Sort("DisplayName", ListSortDirection.Ascending)
            Return explorerViews
        End Function

        ''' <summary>
        ''' Same query as LoadByType with column loading forced off, giving lighter objects whose
        ''' Columns are not filled from the database.
        ''' </summary>
        Public Overloads Function LoadByTypeWithoutColumnData(type As Model.Explorers.ExplorerView.ExplorerViewType, checkPermissions As Boolean, loadShared As Boolean) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadByType = Nothing
            Dim retVal As Model.Explorers.ExplorerView

            Try
                dr = New ExplorerView_LoadByType(ExplorerView_LoadByType_DR(type, checkPermissions, DatabaseProvider.UserId, loadShared))
                While dr.Read
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' False here means the result matches LoadByType called with loadColumnData
                    ' False.
                    FillProperties(retVal, dr, False)
                    explorerViews.Add(retVal)
                End While
            Finally
                dr?.Close()
            End Try
            explorerViews.Sort("DisplayName", ListSortDirection.Ascending)
            Return explorerViews
        End Function

        ''' <summary>
        ''' Loads every view returned by ExplorerView_LoadAll for the current user. Column data is
        ''' loaded by default. This is the only loader whose rows also carry HasPermissions, so only
        ''' objects from this method get that property filled from the database.
        ''' </summary>
        Public Overrides Function LoadAll(Optional loadColumnData As Boolean = True) As GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim explorerViews As New GartaNiaObjectList(Of Model.Explorers.ExplorerView)
            Dim dr As ExplorerView_LoadAll = Nothing
            Dim retVal As Model.Explorers.ExplorerView

            Try
                ' ExplorerView_LoadAll_DR takes no arguments because it reads the user id from
                ' DatabaseProvider itself.
                dr = New ExplorerView_LoadAll(ExplorerView_LoadAll_DR())
                While dr.Read
                    retVal = Model.Explorers.ExplorerView.Create(DatabaseProvider)
                    ' The LoadAll overload of FillProperties also copies HasPermissions.
                    FillProperties(retVal, dr, loadColumnData)
                    explorerViews.Add(retVal)
                End While
            Finally
                dr?.Close()
            End Try
            ' Same DisplayName ascending ordering as the other list loads.
            explorerViews.Sort("DisplayName", ListSortDirection.Ascending)
            Return explorerViews
        End Function

        ''' <summary>
        ''' Saves the view row through ExplorerView_Save, writes the returned id back onto the
        ''' object, and then brings the stored column descriptors in line with explorerView.Columns.
        ''' The result is the saved view's id, or 0 when any step throws.
        ''' </summary>
        Public Overrides Function Save(explorerView As Model.Explorers.ExplorerView, logAsCopy As Boolean) As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_Save", cn)
            Dim retVal As Integer

            Try
                With cmd.Parameters
                    ' The existing id is sent as is; the procedure's RETURN value decides the id
                    ' used afterwards, so new and existing views follow the same path.
                    .Add("@ExplorerViewId", SqlDbType.Int).Value = explorerView.ExplorerViewId
                    ' The stored name comes from DisplayNameLabel, not DisplayName, and is sized
                    ' to 50 characters.
                    .Add("@Name", SqlDbType.NVarChar, 50).Value = explorerView.DisplayNameLabel
                    .Add("@Type", SqlDbType.Int).Value = explorerView.Type
                    ' Both CreatedBy and LastEditedBy receive the current user id; the procedure
                    ' decides which of them applies to an update.
                    .Add("@CreatedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    .Add("@LastEditedBy", SqlDbType.Int).Value = DatabaseProvider.UserId
                    .Add("@AllowOnOU", SqlDbType.Bit).Value = explorerView.AllowOnOU
                    .Add("@AllowOnOUFolder", SqlDbType.Bit).Value = explorerView.AllowOnOUFolder
                    .Add("@AllowOnFile", SqlDbType.Bit).Value = explorerView.AllowOnFile
                    .Add("@AllowOnFileFolder", SqlDbType.Bit).Value = explorerView.AllowOnFileFolder
                    ' RowCount is sent as an Int unchanged from the object; no range check is made
                    ' here.
                    .Add("@RowCount", SqlDbType.Int).Value = explorerView.RowCount
                    .Add("@AvailableToEveryone", SqlDbType.Bit).Value = explorerView.AvailableToEveryone
                    ' The model property AllowOnRelatedFileAndDocumentsOnAddressBook maps to the
                    ' @AllowOnAB parameter, and FillProperties maps the AllowOnAB column back to
                    ' it.
                    .Add("@AllowOnAB", SqlDbType.Bit).Value = explorerView.AllowOnRelatedFileAndDocumentsOnAddressBook
                    .Add("@AllowOnSearch", SqlDbType.Bit).Value = explorerView.AllowOnSearch

                    .Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
                    ' logAsCopy is only forwarded to the procedure; this method does nothing else
                    ' with it.
                    .Add("@LogAsCopy", SqlDbType.Bit).Value = logAsCopy
                    ' The procedure's RETURN statement carries the id of the saved row.
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                ' CInt on the return parameter gives the id used for the rest of the method and
                ' for the result.
                retVal = CInt(cmd.Parameters("@ReturnId").Value)
                ' The id is written onto the object before the columns are processed. If a column
                ' step then throws, the method returns 0 while the object keeps this id.
                explorerView.ExplorerViewId = retVal

                'Column information
                If explorerView.Columns IsNot Nothing Then
                    ' When Columns is Nothing, the stored columns are left untouched. When it is
                    ' an empty list, every stored column for this view is deleted below. Existing
                    ' rows are fetched after the view row is saved, using the id just returned.
                    Dim existingColumns As GartaNiaObjectList(Of GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor) = Global.GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor.LoadByExplorerViewId(DatabaseProvider, retVal)

                    If existingColumns IsNot Nothing Then
                        For Each existingColumn As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In existingColumns
                            ' found starts True and becomes False as soon as a new column with the
                            ' same ExplorerColumnDescriptorId appears. Ending True therefore means
                            ' the stored column is no longer wanted. Example: stored ids 4, 7, 9
                            ' and new ids 7, 9, 0 delete only 4.
                            Dim found As Boolean = True
                            For Each newColumn As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In explorerView.Columns
                                If newColumn.ExplorerColumnDescriptorId = existingColumn.ExplorerColumnDescriptorId Then
                                    found = False
                                    Exit For
                                End If
                            Next
                            If found Then
                                ' Deletion goes through the provider's ExplorerColumnDescriptor
                                ' member, while the stored list above came from the model's static
                                ' LoadByExplorerViewId.
                                DatabaseProvider.ExplorerColumnDescriptor.Delete(existingColumn.ExplorerColumnDescriptorId)
                            End If
                        Next
                    End If

                    ' Every column in the list is saved, including unchanged ones, and each one is
                    ' first pointed at this view's id. This covers columns that were built before
                    ' the view had an id.
                    For Each columnDescriptor As GartaNia.Fundamentals.Model.Explorers.ExplorerColumnDescriptor In explorerView.Columns
                        'Update new or existing column information
                        columnDescriptor.ExplorerViewId = retVal
                        ' Each descriptor saves itself; that save is not part of this method's
                        ' connection, so stored columns may already be updated when a later one
                        ' fails.
                        columnDescriptor.Save()
                    Next
                End If
            Catch ex As Exception
                ' Any exception in the parameters, the procedure call or the column loop yields 0.
                ' The Return inside Catch still runs the Finally block, so the connection is
                ' closed.
                Return 0
            Finally
                cn.Close()
            End Try

            ' Reached only when nothing threw, so retVal holds the procedure's id.
            Return retVal
        End Function

        ''' <summary>
        ''' Reports whether a view is referenced. It first asks ExplorerView_InUse, and if that
        ''' returns 0 it scans user preferences for six settings that may hold a view id. Any
        ''' exception makes the method return True.
        ''' </summary>
        Public Overrides Function IsInUse(explorerViewId As Integer) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_InUse", cn)
            Dim retVal As Boolean
            Dim preferences As GartaNiaObjectList(Of Model.Preferences.UserPreferences)

            Try
                With cmd.Parameters
                    .Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                ' A nonzero RETURN value converts to True and ends the check.
                retVal = CType(cmd.Parameters("@ReturnId").Value, Boolean)

                If retVal Then Return True

                'Check user preferences
                preferences = Provider.UserPreferences.GetAllApplicationPreferences
                ' Each element is typed as ApplicationUserPreferences; the first match in any
                ' preference set returns True at once.
                For Each pref As Model.Preferences.ApplicationUserPreferences In preferences
                    'Search explorer view
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.searchingGridLastExplorerView) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.searchingGridLastExplorerView)
                        ' A setting counts only when AllowUserSetting is True, and its user-level
                        ' value is compared as text. For id 42, the stored value "42" matches but
                        ' "042" or " 42" do not.
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If
                    ' Same test for the external search view setting.
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.externalSearchExplorerViewId) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.externalSearchExplorerViewId)
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If

                    'Recent files explorer view
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.recentFilesGridLastExplorerView) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.recentFilesGridLastExplorerView)
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If
                    ' Same test for the recent documents grid setting.
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.recentDocumentsGridLastExplorerView) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.recentDocumentsGridLastExplorerView)
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If

                    ' Same test for the address book grid setting.
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.addressbookGridlastExplorerView) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.addressbookGridlastExplorerView)
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If

                    ' Same test for the last global search setting; it is the last of the six keys
                    ' scanned for each preference set.
                    If pref.UserSettings IsNot Nothing AndAlso pref.UserSettings.ContainsKey(SettingEnum.lastGlobalSearchExplorerViewId) Then
                        Dim setting As Value = pref.UserSettings(SettingEnum.lastGlobalSearchExplorerViewId)
                        If setting IsNot Nothing AndAlso setting.AllowUserSetting AndAlso setting(TypeSetting.UserSetting) = explorerViewId.ToString Then
                            Return True
                        End If
                    End If
                Next
            Catch ex As Exception
                ' Any failure, in the procedure or in loading preferences, reports the view as in
                ' use.
                Return True
            Finally
                cn.Close()
            End Try

            ' Reached only when the procedure returned 0 and no preference matched, so this
            ' returns False.
            Return retVal
        End Function

        ''' <summary>
        ''' Asks ExplorerView_IsUsedByNodes whether the view is used by nodes of the given node type
        ''' id and converts its RETURN value to Boolean. Zero gives False, any other value gives
        ''' True, and an exception gives True.
        ''' </summary>
        Public Overrides Function IsUsedByNodes(explorerViewId As Integer, nodeTypeId As Integer) As Boolean
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_IsUsedByNodes", cn)
            Dim retVal As Boolean

            Try
                With cmd.Parameters
                    .Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
                    .Add("@NodeTypeId", SqlDbType.Int).Value = nodeTypeId
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()
                cmd.ExecuteNonQuery()
                ' Integer to Boolean conversion: 0 is False, any nonzero value is True.
                retVal = CType(cmd.Parameters("@ReturnId").Value, Boolean)
            Catch ex As Exception
                ' As in IsInUse, a failure is reported as True; the connection is still closed by
                ' Finally.
                Return True
            Finally
                cn.Close()
            End Try

            Return retVal
        End Function

#Region " LoadById "
        ''' <summary>
        ''' Copies one ExplorerView_LoadById row onto the model object. Every call makes two user
        ''' lookups for the creator and last editor display names. When loadColumnData is True it
        ''' also makes a column query, so the cost grows with the number of rows.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Explorers.ExplorerView, dr As ExplorerView_LoadById, loadColumnData As Boolean)
            With objectData
                .ExplorerViewId = dr.ExplorerViewId
                .DisplayName = dr.DisplayName
                .Type = dr.Type
                ' Or on Booleans evaluates both columns, so a view is marked Shared when it is
                ' shared to users, to groups, or to both.
                .Shared = dr.SharedToGroups Or dr.SharedToUsers
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                ' The display name comes from a separate UserInformation.LoadById call for the
                ' creator id; the same pattern follows for the last editor.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
                ' Columns is only assigned when requested; otherwise it keeps whatever the factory
                ' gave the new object.
                If loadColumnData Then .Columns = DatabaseProvider.ExplorerColumnDescriptor.LoadByExplorerViewId(dr.ExplorerViewId)

                .AllowOnOU = dr.AllowOnOU
                .AllowOnOUFolder = dr.AllowOnOUFolder
                .AllowOnFile = dr.AllowOnFile
                .AllowOnFileFolder = dr.AllowOnFileFolder
                .AllowOnRelatedFileAndDocumentsOnAddressBook = dr.AllowOnAB
                .AllowOnSearch = dr.AllowOnSearch
                .RowCount = dr.RowCount
                .AvailableToEveryone = dr.AvailableToEveryone
            End With
        End Sub

        ''' <summary>
        ''' Opens a connection and returns a reader for ExplorerView_LoadById.
        ''' CommandBehavior.CloseConnection hands the connection to the reader, so closing the
        ''' reader closes it too.
        ''' </summary>
        Private Function ExplorerView_LoadById_DR(explorerViewId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_LoadById", cn)

            cmd.Parameters.Add("@ExplorerViewId", SqlDbType.Int).Value = explorerViewId
            cmd.CommandType = CommandType.StoredProcedure
            ' Open is outside the Try, so a failed open throws without a close attempt. Once it is
            ' open, the Catch below owns the cleanup until a reader exists.
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                ' When ExecuteReader throws, no reader owns the connection yet, so it is closed
                ' here before the exception is rethrown unchanged.
                cn.Close()
                Throw
            End Try
        End Function
#End Region

#Region " LoadByNodeType "
        ''' <summary>
        ''' Same mapping as the LoadById overload, but for ExplorerView_LoadByNodeType rows. Columns
        ''' are assigned last, after the permission flags.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Explorers.ExplorerView, dr As ExplorerView_LoadByNodeType, loadColumnData As Boolean)
            With objectData
                .ExplorerViewId = dr.ExplorerViewId
                .DisplayName = dr.DisplayName
                .Type = dr.Type
                ' Same rule as the other overloads: shared to users or to groups sets Shared.
                .Shared = dr.SharedToGroups Or dr.SharedToUsers
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                ' One user lookup for the creator and one for the last editor per row.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName

                .AllowOnOU = dr.AllowOnOU
                .AllowOnOUFolder = dr.AllowOnOUFolder
                .AllowOnFile = dr.AllowOnFile
                .AllowOnFileFolder = dr.AllowOnFileFolder
                .AllowOnRelatedFileAndDocumentsOnAddressBook = dr.AllowOnAB
                .AllowOnSearch = dr.AllowOnSearch
                .RowCount = dr.RowCount
                .AvailableToEveryone = dr.AvailableToEveryone
                ' The column query runs while the outer reader is still positioned on this row.
                If loadColumnData Then .Columns = DatabaseProvider.ExplorerColumnDescriptor.LoadByExplorerViewId(dr.ExplorerViewId)
            End With
        End Sub

        ''' <summary>
        ''' Builds and runs ExplorerView_LoadByNodeType. The enum values for type and node type are
        ''' sent as Int, and the returned reader closes the connection when it is closed.
        ''' </summary>
        Private Function ExplorerView_LoadByNodeType_DR(type As Model.Explorers.ExplorerView.ExplorerViewType, nodeType As NodeType, checkPermissions As Boolean, userId As Integer) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_LoadByNodeType", cn)

            ' Enums are passed through their underlying integer values.
            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = type
            cmd.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeType
            cmd.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            cmd.CommandType = CommandType.StoredProcedure
            ' Same ownership hand-off as the other _DR helpers: the reader owns the connection on
            ' success, and the Catch closes it on failure.
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
#End Region

#Region " LoadByType "
        ''' <summary>
        ''' Maps ExplorerView_LoadByType rows onto the model. It matches the LoadByNodeType overload
        ''' field for field, including the position of the column load.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Explorers.ExplorerView, dr As ExplorerView_LoadByType, LoadColumnData As Boolean)
            With objectData
                .ExplorerViewId = dr.ExplorerViewId
                .DisplayName = dr.DisplayName
                .Type = dr.Type
                .Shared = dr.SharedToGroups Or dr.SharedToUsers
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                ' The two display name lookups run for every row, whatever loadColumnData says.
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName

                .AllowOnOU = dr.AllowOnOU
                .AllowOnOUFolder = dr.AllowOnOUFolder
                .AllowOnFile = dr.AllowOnFile
                .AllowOnFileFolder = dr.AllowOnFileFolder
                .AllowOnRelatedFileAndDocumentsOnAddressBook = dr.AllowOnAB
                .AllowOnSearch = dr.AllowOnSearch
                .RowCount = dr.RowCount
                .AvailableToEveryone = dr.AvailableToEveryone
                ' Column descriptors are only loaded when the caller asked for them.
                If LoadColumnData Then .Columns = DatabaseProvider.ExplorerColumnDescriptor.LoadByExplorerViewId(dr.ExplorerViewId)
            End With
        End Sub

        ''' <summary>
        ''' Builds and runs ExplorerView_LoadByType with type, permission flag, user id and the
        ''' shared-views flag, returning a reader that owns its connection.
        ''' </summary>
        Private Function ExplorerView_LoadByType_DR(type As Model.Explorers.ExplorerView.ExplorerViewType, checkPermissions As Boolean, userId As Integer, loadShared As Boolean) As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_LoadByType", cn)

            cmd.Parameters.Add("@Type", SqlDbType.Int).Value = type
            cmd.Parameters.Add("@CheckPermissions", SqlDbType.Bit).Value = checkPermissions
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = userId
            ' LoadShared is the only parameter this procedure has beyond those of the node-type
            ' query, apart from the missing node type.
            cmd.Parameters.Add("@LoadShared", SqlDbType.Bit).Value = loadShared
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
#End Region

#Region " LoadAll "
        ''' <summary>
        ''' Maps ExplorerView_LoadAll rows, with loadColumnData defaulting to True like LoadAll
        ''' itself. This is the only overload that also sets HasPermissions.
        ''' </summary>
        Private Sub FillProperties(objectData As Model.Explorers.ExplorerView, dr As ExplorerView_LoadAll, Optional loadColumnData As Boolean = True)
            With objectData
                .ExplorerViewId = dr.ExplorerViewId
                .DisplayName = dr.DisplayName
                .Type = dr.Type
                .Shared = dr.SharedToGroups Or dr.SharedToUsers
                .CreatedBy = dr.CreatedBy
                .Created = dr.Created
                .CreatedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.CreatedBy, "").DisplayName
                .LastEditedBy = dr.LastEditedBy
                .LastEdited = dr.LastEdited
                .LastEditedBy_DisplayName = GartaNia.Fundamentals.Model.Users.UserInformation.LoadById(Provider, dr.LastEditedBy, "").DisplayName
                ' Columns are loaded before the permission and row-count fields, unlike the
                ' node-type and type overloads; the order does not change the result.
                If loadColumnData Then .Columns = DatabaseProvider.ExplorerColumnDescriptor.LoadByExplorerViewId(dr.ExplorerViewId)
                .AllowOnOU = dr.AllowOnOU
                .AllowOnOUFolder = dr.AllowOnOUFolder
                .AllowOnFile = dr.AllowOnFile
                .AllowOnFileFolder = dr.AllowOnFileFolder
                .AllowOnRelatedFileAndDocumentsOnAddressBook = dr.AllowOnAB
                .AllowOnSearch = dr.AllowOnSearch
                .RowCount = dr.RowCount
                ' HasPermissions comes from a column only this procedure's rows carry; the other
                ' loaders leave it at its default.
                .HasPermissions = dr.HasPermissions
                .AvailableToEveryone = dr.AvailableToEveryone
            End With
        End Sub

        ''' <summary>
        ''' Runs ExplorerView_LoadAll for the current user and returns a reader that closes its
        ''' connection when it is closed.
        ''' </summary>
        Private Function ExplorerView_LoadAll_DR() As SqlDataReader
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("ExplorerView_LoadAll", cn)

            ' The user id is read here from DatabaseProvider rather than passed in, unlike the
            ' other helpers.
            cmd.Parameters.Add("@UserId", SqlDbType.Int).Value = DatabaseProvider.UserId
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try
        End Function
#End Region

#Region " Store Procedure return classes "
        ''' <summary>
        ''' Typed view over one row of ExplorerView_LoadById. The fields hold column ordinals, not
        ''' values, and each property reads the current row through GartaNiaDB.
        ''' </summary>
        Private Class ExplorerView_LoadById
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader is handed to the base wrapper, which the properties reach as GartaNiaDB.
            ''' </summary>
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ExplorerViewId As Integer
            Private _DisplayName As Integer
            Private _Type As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SharedToUsers As Integer
            Private _SharedToGroups As Integer
            Private _AllowOnOU As Integer
            Private _AllowOnOUFolder As Integer
            Private _AllowOnFile As Integer
            Private _AllowOnFileFolder As Integer
            Private _RowCount As Integer
            Private _AvailableToEveryone As Integer
            Private _AllowOnAB As Integer
            Private _AllowOnSearch As Integer

            ''' <summary>
            ''' Resolves every column position by name in one place; SqlDataReader.GetOrdinal throws
            ''' IndexOutOfRangeException if the procedure stops returning one of these columns.
            ''' Until this runs, every field is 0 and would point the properties at the first
            ''' column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SharedToUsers = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToUsers")
                _SharedToGroups = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToGroups")
                _AllowOnOU = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOU")
                _AllowOnOUFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOUFolder")
                _AllowOnFile = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFile")
                _AllowOnFileFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFileFolder")
                _RowCount = GartaNiaDB.SQLDataReader.GetOrdinal("RowCount")
                _AvailableToEveryone = GartaNiaDB.SQLDataReader.GetOrdinal("AvailableToEveryone")
                _AllowOnAB = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnAB")
                _AllowOnSearch = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnSearch")
            End Sub

            Public ReadOnly Property ExplorerViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExplorerViewId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' The integer is cast to the enum without a check, so a value with no matching member
            ''' passes through as a raw number.
            ''' </summary>
            Public ReadOnly Property Type As Model.Explorers.ExplorerView.ExplorerViewType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Explorers.ExplorerView.ExplorerViewType)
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

            ''' <summary>
            ''' SharedToUsers and SharedToGroups are read separately and combined with Or in
            ''' FillProperties.
            ''' </summary>
            Public ReadOnly Property SharedToUsers As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToUsers)
                End Get
            End Property

            Public ReadOnly Property SharedToGroups As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToGroups)
                End Get
            End Property

            Public ReadOnly Property AllowOnOU As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOU)
                End Get
            End Property

            Public ReadOnly Property AllowOnOUFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOUFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnFile As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFile)
                End Get
            End Property

            Public ReadOnly Property AllowOnFileFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFileFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnAB As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnAB)
                End Get
            End Property

            Public ReadOnly Property RowCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RowCount)
                End Get
            End Property

            Public ReadOnly Property AvailableToEveryone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AvailableToEveryone)
                End Get
            End Property

            Public ReadOnly Property AllowOnSearch As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnSearch)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed row view over ExplorerView_LoadByNodeType. It holds the same seventeen column
        ''' ordinals as the LoadById wrapper, and each property reads the current row through
        ''' GartaNiaDB.
        ''' </summary>
        Private Class ExplorerView_LoadByNodeType
            Inherits Provider.StoredProcedureWrapperBase

            ''' <summary>
            ''' The reader passed in comes from ExplorerView_LoadByNodeType_DR and owns its
            ''' connection.
            ''' </summary>
            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ExplorerViewId As Integer
            Private _DisplayName As Integer
            Private _Type As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SharedToUsers As Integer
            Private _SharedToGroups As Integer
            Private _AllowOnOU As Integer
            Private _AllowOnOUFolder As Integer
            Private _AllowOnFile As Integer
            Private _AllowOnFileFolder As Integer
            Private _RowCount As Integer
            Private _AvailableToEveryone As Integer
            Private _AllowOnAB As Integer
            Private _AllowOnSearch As Integer

            ''' <summary>
            ''' Looks up each column name once; a renamed or missing column fails here with
            ''' IndexOutOfRangeException rather than when a single property is read.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SharedToUsers = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToUsers")
                _SharedToGroups = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToGroups")
                _AllowOnOU = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOU")
                _AllowOnOUFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOUFolder")
                _AllowOnFile = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFile")
                _AllowOnFileFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFileFolder")
                _RowCount = GartaNiaDB.SQLDataReader.GetOrdinal("RowCount")
                _AvailableToEveryone = GartaNiaDB.SQLDataReader.GetOrdinal("AvailableToEveryone")
                _AllowOnAB = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnAB")
                _AllowOnSearch = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnSearch")
            End Sub

            Public ReadOnly Property ExplorerViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExplorerViewId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' The stored integer becomes an ExplorerViewType without validation.
            ''' </summary>
            Public ReadOnly Property Type As Model.Explorers.ExplorerView.ExplorerViewType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Explorers.ExplorerView.ExplorerViewType)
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

            Public ReadOnly Property SharedToUsers As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToUsers)
                End Get
            End Property

            Public ReadOnly Property SharedToGroups As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToGroups)
                End Get
            End Property

            Public ReadOnly Property AllowOnOU As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOU)
                End Get
            End Property

            Public ReadOnly Property AllowOnOUFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOUFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnFile As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFile)
                End Get
            End Property

            Public ReadOnly Property AllowOnFileFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFileFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnAB As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnAB)
                End Get
            End Property

            Public ReadOnly Property AllowOnSearch As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnSearch)
                End Get
            End Property

            Public ReadOnly Property RowCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RowCount)
                End Get
            End Property

            Public ReadOnly Property AvailableToEveryone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AvailableToEveryone)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed row view over ExplorerView_LoadByType with the same column set as the node-type
        ''' wrapper; properties read the current row by the ordinals resolved in GetOrdinal.
        ''' </summary>
        Private Class ExplorerView_LoadByType
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ExplorerViewId As Integer
            Private _DisplayName As Integer
            Private _Type As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SharedToUsers As Integer
            Private _SharedToGroups As Integer
            Private _AllowOnOU As Integer
            Private _AllowOnOUFolder As Integer
            Private _AllowOnFile As Integer
            Private _AllowOnFileFolder As Integer
            Private _RowCount As Integer
            Private _AvailableToEveryone As Integer
            Private _AllowOnAB As Integer
            Private _AllowOnSearch As Integer

            ''' <summary>
            ''' The column names must match the procedure's result set exactly as spelled here,
            ''' because lookup is by name.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SharedToUsers = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToUsers")
                _SharedToGroups = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToGroups")
                _AllowOnOU = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOU")
                _AllowOnOUFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOUFolder")
                _AllowOnFile = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFile")
                _AllowOnFileFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFileFolder")
                _RowCount = GartaNiaDB.SQLDataReader.GetOrdinal("RowCount")
                _AvailableToEveryone = GartaNiaDB.SQLDataReader.GetOrdinal("AvailableToEveryone")
                _AllowOnAB = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnAB")
                _AllowOnSearch = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnSearch")
            End Sub

            Public ReadOnly Property ExplorerViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExplorerViewId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            ''' <summary>
            ''' The integer from the Type column is cast straight to ExplorerViewType.
            ''' </summary>
            Public ReadOnly Property Type As Model.Explorers.ExplorerView.ExplorerViewType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Explorers.ExplorerView.ExplorerViewType)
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

            Public ReadOnly Property SharedToUsers As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToUsers)
                End Get
            End Property

            Public ReadOnly Property SharedToGroups As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_SharedToGroups)
                End Get
            End Property

            Public ReadOnly Property AllowOnOU As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOU)
                End Get
            End Property

            Public ReadOnly Property AllowOnOUFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOUFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnFile As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFile)
                End Get
            End Property

            Public ReadOnly Property AllowOnFileFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFileFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnAB As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnAB)
                End Get
            End Property

            Public ReadOnly Property AllowOnSearch As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnSearch)
                End Get
            End Property

            Public ReadOnly Property RowCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RowCount)
                End Get
            End Property

            Public ReadOnly Property AvailableToEveryone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AvailableToEveryone)
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Typed row view over ExplorerView_LoadAll. It carries one more ordinal than the other
        ''' wrappers, for the HasPermissions column, which only this procedure's rows provide.
        ''' </summary>
        Private Class ExplorerView_LoadAll
            Inherits Provider.StoredProcedureWrapperBase

            Public Sub New(dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Private _ExplorerViewId As Integer
            Private _DisplayName As Integer
            Private _Type As Integer
            Private _Created As Integer
            Private _CreatedBy As Integer
            Private _LastEdited As Integer
            Private _LastEditedBy As Integer
            Private _SharedToUsers As Integer
            Private _SharedToGroups As Integer
            Private _AllowOnOU As Integer
            Private _AllowOnOUFolder As Integer
            Private _AllowOnFile As Integer
            Private _AllowOnFileFolder As Integer
            Private _RowCount As Integer
            ''' <summary>
            ''' Holds the ordinal of HasPermissions, the column that sets the model's permission
            ''' flag in the LoadAll overload of FillProperties.
            ''' </summary>
            Private _HasPermissions As Integer
            Private _AvailableToEveryone As Integer
            Private _AllowOnAB As Integer
            Private _AllowOnSearch As Integer

            ''' <summary>
            ''' Resolves eighteen ordinals by name, including HasPermissions, so this wrapper fails
            ''' if ExplorerView_LoadAll stops returning that column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _ExplorerViewId = GartaNiaDB.SQLDataReader.GetOrdinal("ExplorerViewId")
                _DisplayName = GartaNiaDB.SQLDataReader.GetOrdinal("DisplayName")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Created = GartaNiaDB.SQLDataReader.GetOrdinal("Created")
                _CreatedBy = GartaNiaDB.SQLDataReader.GetOrdinal("CreatedBy")
                _LastEdited = GartaNiaDB.SQLDataReader.GetOrdinal("LastEdited")
                _LastEditedBy = GartaNiaDB.SQLDataReader.GetOrdinal("LastEditedBy")
                _SharedToUsers = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToUsers")
                _SharedToGroups = GartaNiaDB.SQLDataReader.GetOrdinal("SharedToGroups")
                _AllowOnOU = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOU")
                _AllowOnOUFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnOUFolder")
                _AllowOnFile = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFile")
                _AllowOnFileFolder = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnFileFolder")
                _RowCount = GartaNiaDB.SQLDataReader.GetOrdinal("RowCount")
                _HasPermissions = GartaNiaDB.SQLDataReader.GetOrdinal("HasPermissions")
                _AvailableToEveryone = GartaNiaDB.SQLDataReader.GetOrdinal("AvailableToEveryone")
                _AllowOnAB = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnAB")
                _AllowOnSearch = GartaNiaDB.SQLDataReader.GetOrdinal("AllowOnSearch")
            End Sub

            Public ReadOnly Property ExplorerViewId As Integer
                Get
                    Return GartaNiaDB.GetInteger(_ExplorerViewId)
                End Get
            End Property

            Public ReadOnly Property DisplayName As String
                Get
                    Return GartaNiaDB.GetString(_DisplayName)
                End Get
            End Property

            Public ReadOnly Property Type As Model.Explorers.ExplorerView.ExplorerViewType
                Get
                    Return CType(GartaNiaDB.GetInteger(_Type), Model.Explorers.ExplorerView.ExplorerViewType)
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

            ''' <summary>
            ''' Reads the flag into a local before returning it; the value is the same as a direct
            ''' return.
            ''' </summary>
            Public ReadOnly Property SharedToUsers As Boolean
                Get
                    Dim retVal As Boolean = GartaNiaDB.GetBoolean(_SharedToUsers)
                    Return retVal
                End Get
            End Property

            Public ReadOnly Property SharedToGroups As Boolean
                Get
                    Dim retVal As Boolean = GartaNiaDB.GetBoolean(_SharedToGroups)
                    Return retVal
                End Get
            End Property

            Public ReadOnly Property AllowOnOU As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOU)
                End Get
            End Property

            Public ReadOnly Property AllowOnOUFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnOUFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnFile As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFile)
                End Get
            End Property

            Public ReadOnly Property AllowOnFileFolder As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnFileFolder)
                End Get
            End Property

            Public ReadOnly Property AllowOnAB As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnAB)
                End Get
            End Property

            Public ReadOnly Property AllowOnSearch As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AllowOnSearch)
                End Get
            End Property

            Public ReadOnly Property RowCount As Integer
                Get
                    Return GartaNiaDB.GetInteger(_RowCount)
                End Get
            End Property

            ''' <summary>
            ''' Exposes the HasPermissions column; FillProperties copies it onto the model only for
            ''' LoadAll.
            ''' </summary>
            Public ReadOnly Property HasPermissions As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_HasPermissions)
                End Get
            End Property

            Public ReadOnly Property AvailableToEveryone As Boolean
                Get
                    Return GartaNiaDB.GetBoolean(_AvailableToEveryone)
                End Get
            End Property
        End Class
#End Region

    End Class
End Namespace
