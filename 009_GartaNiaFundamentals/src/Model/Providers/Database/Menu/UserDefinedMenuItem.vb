' Stores and reads user-defined menu items in SQL Server through stored procedures. Each load
' method gets an open SqlDataReader from a private _DR helper, wraps it in a nested class that
' looks up column positions by name, and copies each row into a new model item bound to the same
' provider. SaveList builds on these calls: it reads the items already stored for a menu, saves
' every item in the menu's list, then deletes stored items whose id no longer appears in that
' list. Each stored-procedure call runs on a new connection opened just for it.
Imports GartaNia.Fundamentals.Model.Menu
Imports Microsoft.Data.SqlClient
Imports GartaNiaDB


Namespace Model.Providers.Database.Menu
    ''' <summary>
    ''' DatabaseProvider returns the inherited Provider typed as the database provider, which gives
    ''' the methods here its ConnectionString and its other providers, such as the
    ''' UserDefinedMenuItem provider used by SaveList.
    ''' </summary>
    Public Class UserDefinedMenuItem
        Inherits Model.Providers.Menu.UserDefinedMenuItem


        Public Sub New(provider As Model.Providers.Database.Provider)
            MyBase.New(provider)
        End Sub

        Private ReadOnly Property DatabaseProvider() As Model.Providers.Database.Provider
            Get
                Return Me.Provider
            End Get
        End Property

        ''' <summary>
        ''' Runs the delete procedure for one item id and returns nothing, so no check is made here
        ''' that a row existed. The Finally block closes the connection whether or not
        ''' ExecuteNonQuery throws.
        ''' </summary>
        Public Overrides Sub Delete(ByVal userDefinedMenuItemId As Integer)

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("UserDefinedMenuItem_Delete", cn)

            Try

                cmd.Parameters.Add("@menuItemId", SqlDbType.Int).Value = userDefinedMenuItemId

                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()

                cmd.ExecuteNonQuery()

            Finally
                cn.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Returns Nothing when the procedure yields no row. Only the first row is read, so any
        ''' further rows are ignored.
        ''' </summary>
        Public Overrides Function LoadById(ByVal userDefinedMenuItemId As Integer) As Model.Menu.UserDefinedMenuItem
            Dim udmi As Model.Menu.UserDefinedMenuItem = Nothing
            Dim dr As UserDefinedMenuItemLoadById = Nothing

            Try
                dr = New UserDefinedMenuItemLoadById(UserDefinedMenuItemLoadById_DR(userDefinedMenuItemId))

                'read from datareader
                If (dr.Read()) Then
                    udmi = New Model.Menu.UserDefinedMenuItem(Me.DatabaseProvider) With
                        {
                            .MenuItemId = dr.MenuItemId,
                            .Title = dr.Title,
                            .MenuId = dr.MenuId,
                            .Command = dr.Command
                        }
                    ' HotKey is stored as an integer and turned back into a Keys value here. A key
                    ' combined with modifier flags survives the trip, because Save writes KeyData
                    ' as an Int: for example, Keys.Control Or Keys.S is 131072 + 83 = 131155.
                    udmi.KeyData = CType(dr.HotKey, System.Windows.Forms.Keys)
                    udmi.ReportId = dr.ReportId
                End If
            Finally
                ' dr stays Nothing when the _DR call throws before the wrapper exists. This check
                ' keeps the Finally block from raising a null reference error that would hide the
                ' original exception.
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            ' return business object
            Return udmi
        End Function

        ''' <summary>
        ''' Closes the connection itself only when ExecuteReader fails. Otherwise the reader
        ''' returned here owns it through CommandBehavior.CloseConnection, so the caller must
        ''' close the reader.
        ''' </summary>
        Private Function UserDefinedMenuItemLoadById_DR(ByVal userDefinedMenuItemId As Integer) As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("UserDefinedMenuItem_LoadById", cn) With {.CommandType = CommandType.StoredProcedure}
            cmd.Parameters.Add("@MenuItemId", SqlDbType.Int).Value = userDefinedMenuItemId

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Returns an empty list, not Nothing, when the parent menu has no items. Rows are added in
        ''' the order the procedure returns them.
        ''' </summary>
        Public Overrides Function LoadByParent(parentMenuId As Integer) As GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
            Dim menuItems As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
            Dim dr As UserDefinedMenuItemLoadByParentId = Nothing

            Try
                dr = New UserDefinedMenuItemLoadByParentId(UserDefinedMenuItemLoadByParentId_DR(parentMenuId))
                Dim result As Model.Menu.UserDefinedMenuItem
                'read from datareader
                While dr.Read
                    result = New Model.Menu.UserDefinedMenuItem(Me.DatabaseProvider)
                    ' FillProperties reads the reader's current row, so it must be called only
                    ' after Read returns True. A new item is created for each row, so no two list
                    ' entries share an object.
                    FillProperties(result, dr)
                    menuItems.Add(result)
                End While

            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return menuItems
        End Function

        ''' <summary>
        ''' Copies all six columns of the current row into the item, ReportId included. This is the
        ''' overload picked for the by-parent wrapper type.
        ''' </summary>
        Private Overloads Sub FillProperties(ObjectData As Model.Menu.UserDefinedMenuItem, dr As UserDefinedMenuItemLoadByParentId)
            ObjectData.MenuItemId = dr.MenuItemId
            ObjectData.Title = dr.Title
            ObjectData.MenuId = dr.MenuId
            ObjectData.Command = dr.Command
            ObjectData.KeyData = dr.HotKey
            ObjectData.ReportId = dr.ReportId
        End Sub

        Private Function UserDefinedMenuItemLoadByParentId_DR(ByVal parentMenuId As Integer) As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("UserDefinedMenuItem_LoadByParentId", cn) With {.CommandType = CommandType.StoredProcedure}
            cmd.Parameters.Add("@ParentMenuId", SqlDbType.Int).Value = parentMenuId

            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function

        ''' <summary>
        ''' Sends every field of the item, MenuItemId included, to one save procedure. It returns
        ''' the integer the procedure gives back through the ReturnValue parameter. The Return
        ''' inside Try still runs Finally, so the connection is closed before the value reaches the
        ''' caller.
        ''' </summary>
        Public Overrides Function Save(userDefinedMenuItem As Model.Menu.UserDefinedMenuItem) As Integer
            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("UserDefinedMenuItem_Save", cn)

            Try
                With cmd.Parameters

                    .Add("@MenuId", SqlDbType.Int).Value = userDefinedMenuItem.MenuId
                    .Add("@Title", SqlDbType.NVarChar, 255).Value = userDefinedMenuItem.Title
                    .Add("@MenuItemId", SqlDbType.Int).Value = userDefinedMenuItem.MenuItemId
                    .Add("@Command", SqlDbType.NVarChar, 255).Value = userDefinedMenuItem.Command
                    .Add("@HotKey", SqlDbType.Int).Value = userDefinedMenuItem.KeyData
                    .Add("@ReportId", SqlDbType.Int).Value = userDefinedMenuItem.ReportId
                    .Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With

                cmd.CommandType = CommandType.StoredProcedure
                cn.Open()

                cmd.ExecuteNonQuery()

                ' The ReturnValue parameter is filled only after the command has run, so it is
                ' read after ExecuteNonQuery. CInt fails if the procedure leaves it DBNull.
                Return CInt(cmd.Parameters("@ReturnId").Value)

            Finally
                cn.Close()
            End Try
        End Function

        Public Sub SaveList(ByVal menu As Model.Menu.UserDefinedMenu)

            ' The stored items are read before any save, so this snapshot holds only rows that
            ' existed before the call. Items inserted by the loop below are therefore never
            ' candidates for deletion.
            Dim currentUserMenuItems As GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem) =
                    DatabaseProvider.UserDefinedMenuItem.LoadByParent(menu.MenuId)
            Dim objectFound As Boolean

            ' A menu with no list is treated as an empty list. Every stored item of that menu is
            ' then deleted by the loop further down.
            If (menu.IsListNothing) Then menu.ListItems = New GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)

            ' Each item gets the menu's MenuId before it is saved. Items created without a parent,
            ' or carrying another menu's id, are written under this menu.
            For Each item As Model.Menu.UserDefinedMenuItem In menu.ListItems
                item.MenuId = menu.MenuId
                Model.Menu.UserDefinedMenuItem.Save(DatabaseProvider, item)
            Next

            ' Worked example: stored ids 1, 2 and 3, and list ids 1 and 3 plus a newly saved item.
            ' Ids 1 and 3 find a match and stay, while 2 has no match and is deleted. Matching
            ' compares MenuItemId in a nested scan, so the work grows with stored count times list
            ' count.
            For Each menuItem As Model.Menu.UserDefinedMenuItem In currentUserMenuItems
                objectFound = False
                For Each jobToDoMenuItem As Model.Menu.UserDefinedMenuItem In menu.ListItems
                    If (jobToDoMenuItem.MenuItemId = menuItem.MenuItemId) Then
                        objectFound = True
                        Exit For
                    End If
                Next
                ' Deletion goes through the model class's shared Delete with the stored item's id,
                ' once per stored item with no match in the list.
                If Not objectFound Then
                    Model.Menu.UserDefinedMenuItem.Delete(DatabaseProvider, menuItem.MenuItemId)
                End If
            Next

        End Sub

        ''' <summary>
        ''' Loads from a procedure that takes no parameters, so the result does not depend on a
        ''' menu. The result has no ReportId column, so items returned here keep whatever ReportId
        ''' the model item starts with.
        ''' </summary>
        Public Overloads Overrides Function LoadAllWithHotKey() As GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
            Dim menuItems As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenuItem)
            Dim dr As UserDefinedMenuItemLoadAllWithHotKey = Nothing

            Try
                dr = New UserDefinedMenuItemLoadAllWithHotKey(UserDefinedMenuItemLoadAllWithHotKey_DR())
                Dim result As Model.Menu.UserDefinedMenuItem
                'read from datareader
                While dr.Read
                    result = New Model.Menu.UserDefinedMenuItem(Me.DatabaseProvider)
                    FillProperties(result, dr)
                    menuItems.Add(result)
                End While

            Finally
                If (Not dr Is Nothing) Then dr.Close()
            End Try

            Return menuItems
        End Function

        ''' <summary>
        ''' Overload for the hot-key result. It sets five fields and never touches ReportId, because
        ''' that wrapper has no ReportId getter.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Menu.UserDefinedMenuItem, ByVal dr As UserDefinedMenuItemLoadAllWithHotKey)
            ObjectData.MenuItemId = dr.MenuItemId
            ObjectData.Title = dr.Title
            ObjectData.MenuId = dr.MenuId
            ObjectData.Command = dr.Command
            ObjectData.KeyData = dr.HotKey
        End Sub

        ''' <summary>
        ''' Same reader handling as the other _DR helpers, but no parameters are sent. The
        ''' connection belongs to the returned reader unless ExecuteReader throws.
        ''' </summary>
        Private Function UserDefinedMenuItemLoadAllWithHotKey_DR() As SqlDataReader

            Dim cn As New SqlConnection(DatabaseProvider.ConnectionString)
            Dim cmd As New SqlCommand("UserDefinedMenuItem_LoadAllWithHotKey", cn)
            cmd.CommandType = CommandType.StoredProcedure
            cn.Open()
            Try
                Return cmd.ExecuteReader(CommandBehavior.CloseConnection)
            Catch
                cn.Close()
                Throw
            End Try

        End Function


        ''' <summary>
        ''' Typed view over the LoadById reader. The Integer fields hold column positions, not
        ''' values. GetOrdinal fills them from column names, so each getter reads the current row by
        ''' position.
        ''' </summary>
        Private Class UserDefinedMenuItemLoadById
            Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _MenuItemId As Integer
            Private _Title As Integer
            Private _MenuId As Integer
            Private _Command As Integer
            Private _HotKey As Integer
            Private _ReportId As Integer

            'Initializes a new instance of the UserDefinedMenuItemLoadById class.
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ' Gets column numbers from the datareader for the columns of the stored procedure.
            Protected Overrides Sub GetOrdinal()
                ' SqlDataReader.GetOrdinal throws IndexOutOfRangeException when a named column is
                ' missing from the result. Renaming a column in the procedure therefore breaks
                ' this lookup, not a later read.
                _MenuItemId = SQLDataReader.GetOrdinal("MenuItemId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _MenuId = SQLDataReader.GetOrdinal("MenuId")
                _Command = SQLDataReader.GetOrdinal("Command")
                _HotKey = SQLDataReader.GetOrdinal("HotKey")
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
            End Sub

            'Gets the MenuItemId column.
            'Key
            'DataType:System.Int32
            Public ReadOnly Property MenuItemId() As Integer
                Get
                    Return GetInteger(_MenuItemId)
                End Get
            End Property

            'Gets the Title column.
            'DataType:System.String
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            'Gets the MenuId column.
            'DataType:System.Int32
            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GetInteger(_MenuId)
                End Get
            End Property

            'Gets the Command column.
            'DataType:System.String
            Public ReadOnly Property Command() As String
                Get
                    Return GetString(_Command)
                End Get
            End Property

            'Gets the HotKey column.
            'DataType:System.Int32
            Public ReadOnly Property HotKey() As Integer
                Get
                    Return GetInteger(_HotKey)
                End Get
            End Property

            Public ReadOnly Property ReportId() As Integer
                Get
                    Return GetInteger(_ReportId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Has the same columns as the LoadById wrapper. It is a separate class so that the
        ''' FillProperties overload is chosen by wrapper type.
        ''' </summary>
        Private Class UserDefinedMenuItemLoadByParentId
            Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _MenuItemId As Integer
            Private _Title As Integer
            Private _MenuId As Integer
            Private _Command As Integer
            Private _HotKey As Integer
            Private _ReportId As Integer

            'Initializes a new instance of the UserDefinedMenuItemLoadByParentId class.
            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ' Gets column numbers from the datareader for the columns of the stored procedure.
            Protected Overrides Sub GetOrdinal()
                ' Column names must match the procedure's result set exactly as looked up here.
                ' Changing one means changing both the procedure and this list.
                _MenuItemId = SQLDataReader.GetOrdinal("MenuItemId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _MenuId = SQLDataReader.GetOrdinal("MenuId")
                _Command = SQLDataReader.GetOrdinal("Command")
                _HotKey = SQLDataReader.GetOrdinal("HotKey")
                _ReportId = SQLDataReader.GetOrdinal("ReportId")
            End Sub

            'Gets the MenuItemId column.
            'Key
            'DataType:System.Int32
            Public ReadOnly Property MenuItemId() As Integer
                Get
                    Return GetInteger(_MenuItemId)
                End Get
            End Property

            'Gets the Title column.
            'DataType:System.String
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            'Gets the MenuId column.
            'DataType:System.Int32
            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GetInteger(_MenuId)
                End Get
            End Property

            'Gets the Command column.
            'DataType:System.String
            Public ReadOnly Property Command() As String
                Get
                    Return GetString(_Command)
                End Get
            End Property

            'Gets the HotKey column.
            'DataType:System.Int32
            Public ReadOnly Property HotKey() As Integer
                Get
                    Return GetInteger(_HotKey)
                End Get
            End Property

            Public ReadOnly Property ReportId() As Integer
                Get
                    Return GetInteger(_ReportId)
                End Get
            End Property

        End Class

        ''' <summary>
        ''' Declares five column positions and no ReportId. This matches the five fields set by its
        ''' FillProperties overload and the columns the hot-key procedure is expected to return.
        ''' </summary>
        Private Class UserDefinedMenuItemLoadAllWithHotKey
            Inherits Model.Providers.Database.Provider.StoredProcedureWrapperBase

            Private _MenuItemId As Integer
            Private _Title As Integer
            Private _MenuId As Integer
            Private _Command As Integer
            Private _HotKey As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ' Gets column numbers from the datareader for the columns of the stored procedure.
            Protected Overrides Sub GetOrdinal()
                _MenuItemId = SQLDataReader.GetOrdinal("MenuItemId")
                _Title = SQLDataReader.GetOrdinal("Title")
                _MenuId = SQLDataReader.GetOrdinal("MenuId")
                _Command = SQLDataReader.GetOrdinal("Command")
                _HotKey = SQLDataReader.GetOrdinal("HotKey")
            End Sub

            'Gets the MenuItemId column.
            'Key
            'DataType:System.Int32
            Public ReadOnly Property MenuItemId() As Integer
                Get
                    Return GetInteger(_MenuItemId)
                End Get
            End Property

            'Gets the Title column.
            'DataType:System.String
            Public ReadOnly Property Title() As String
                Get
                    Return GetString(_Title)
                End Get
            End Property

            'Gets the MenuId column.
            'DataType:System.Int32
            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GetInteger(_MenuId)
                End Get
            End Property

            'Gets the Command column.
            'DataType:System.String
            Public ReadOnly Property Command() As String
                Get
                    Return GetString(_Command)
                End Get
            End Property

            'Gets the HotKey column.
            'DataType:System.Int32
            Public ReadOnly Property HotKey() As Integer
                Get
                    Return GetInteger(_HotKey)
                End Get
            End Property

        End Class
    End Class

End Namespace
