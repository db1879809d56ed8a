' Stores user-defined menus through SQL Server stored procedures and maps their rows onto
' Model.Menu.UserDefinedMenu objects. Each loader gets an open SqlDataReader from a private _DR
' helper and wraps it in a nested class that finds the MenuId, Type and Title columns by name. It
' closes that wrapper in Finally, which also closes the connection because the reader was opened
' with CommandBehavior.CloseConnection. Delete calls InUse first and refuses menus that are in
' use. Save writes the menu, then hands it to the menu item provider so the items are saved
' against the returned id. LoadGlobalMenu combines LoadByType with a load of the menu's items.
Imports GartaNia.Fundamentals.Exceptions
Imports GartaNia.Fundamentals.Model.Providers.Menu
Imports Microsoft.Data.SqlClient

Namespace Model.Providers.Database.Menu
    Public Class UserDefinedMenu
        Inherits GartaNia.Fundamentals.Model.Providers.Menu.UserDefinedMenu

#Region "Private Classes"
        ''' <summary>
        ''' Reader wrapper for UserDefinedMenu_LoadByObjectAndNodeType. The three fields are column
        ''' ordinals filled by GetOrdinal, and the properties read the current row at those
        ''' ordinals.
        ''' </summary>
        Private Class UserDefinedMenuLoadByObjectAndType
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Type As Integer
            Private _Title As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            ''' <summary>
            ''' The names must match the procedure's result set, since SqlDataReader.GetOrdinal
            ''' throws IndexOutOfRangeException for a missing column.
            ''' </summary>
            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            End Sub

            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Same three columns and ordinal caching, bound to the UserDefinedMenu_LoadById result
        ''' set.
        ''' </summary>
        Private Class UserDefinedMenuLoadById
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Type As Integer
            Private _Title As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            End Sub

            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property

        End Class
        ''' <summary>
        ''' Wrapper for UserDefinedMenu_LoadByType. Its type is what selects the FillProperties
        ''' overload that LoadByType uses.
        ''' </summary>
        Private Class UserDefinedMenuLoadByType
            Inherits Provider.StoredProcedureWrapperBase

            Private _MenuId As Integer
            Private _Type As Integer
            Private _Title As Integer

            Public Sub New(ByVal dataReader As SqlDataReader)
                MyBase.New(dataReader)
            End Sub

            Protected Overrides Sub GetOrdinal()
                _MenuId = GartaNiaDB.SQLDataReader.GetOrdinal("MenuId")
                _Type = GartaNiaDB.SQLDataReader.GetOrdinal("Type")
                _Title = GartaNiaDB.SQLDataReader.GetOrdinal("Title")
            End Sub

            Public ReadOnly Property MenuId() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_MenuId)
                End Get
            End Property

            Public ReadOnly Property Type() As Integer
                Get
                    Return GartaNiaDB.GetInteger(_Type)
                End Get
            End Property
            Public ReadOnly Property Title As String
                Get
                    Return GartaNiaDB.GetString(_Title)
                End Get
            End Property
        End Class
#End Region

        Public Sub New(provider As Provider)
            MyBase.New(provider)
        End Sub

#Region "Properties"
        Private ReadOnly Property DatabaseProvider() As Provider
            Get
                Return CType(Provider, Provider)
            End Get
        End Property
#End Region

#Region "Methods"
        ''' <summary>
        ''' Refuses to delete a menu that InUse reports as used, throwing ObjectIsUsed before this
        ''' connection opens. InUse runs on its own connection. Any other exception propagates after
        ''' Finally closes this connection, which is harmless if Open never ran.
        ''' </summary>
        Public Overrides Sub Delete(ByVal userDefinedMenuId As Integer)
            Dim myCommand As SqlCommand
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_Delete", myConnection)
            Try
                If (InUse(userDefinedMenuId)) Then Throw New ObjectIsUsed
                myCommand.Parameters.Add("@menuId", SqlDbType.Int).Value = userDefinedMenuId
                myCommand.CommandType = CommandType.StoredProcedure
                myConnection.Open()
                myCommand.ExecuteNonQuery()
            Finally
                myConnection.Close()
            End Try
        End Sub

        ''' <summary>
        ''' Turns the integer RETURN status of UserDefinedMenu_CheckName into the result: 0 is False
        ''' and any nonzero value is True.
        ''' </summary>
        Public Overrides Function CheckName(id As Integer, name As String) As Boolean
            Dim mycommand As SqlCommand
            Dim result As Boolean
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            mycommand = New SqlCommand("UserDefinedMenu_CheckName", myConnection)
            mycommand.Parameters.Add("@Id", SqlDbType.Int).Value = id
            mycommand.Parameters.Add("@name", SqlDbType.NVarChar, 255).Value = name
            mycommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            mycommand.CommandType = CommandType.StoredProcedure
            Try
                myConnection.Open()
                mycommand.ExecuteNonQuery()
                myConnection.Close()
                ' The ReturnValue parameter is filled when ExecuteNonQuery completes, so reading
                ' it after Close works.
                result = CType(mycommand.Parameters.Item("@ReturnId").Value, Boolean)
            Finally
                myConnection.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Returns True when UserDefinedMenu_InUse returns a nonzero status. The parameter is read
        ''' after Finally has closed the connection, which works because its value was set when
        ''' execution completed. If execution throws, the exception leaves before this read.
        ''' </summary>
        Public Overrides Function InUse(ByVal menuId As Integer) As Boolean
            Dim myCommand As SqlCommand
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_InUse", myConnection)
            Try
                myCommand.Parameters.Add("@menuId", SqlDbType.Int).Value = menuId
                myCommand.Parameters.Add("@ReturnResult", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                myCommand.CommandType = CommandType.StoredProcedure
                myConnection.Open()
                myCommand.ExecuteNonQuery()
            Finally
                myConnection.Close()
            End Try
            Return CType(myCommand.Parameters("@ReturnResult").Value, Boolean)
        End Function

        ''' <summary>
        ''' Builds a menu from the first row matching the typeId, nodeType and menuStyle
        ''' combination, or returns Nothing when no row matches. Only MenuId, Type and Title are
        ''' set, and the menu's items are not loaded here.
        ''' </summary>
        Public Overrides Function LoadByTypeIdAndType(ByVal typeId As Integer, ByVal nodeType As Enums.NodeType, ByVal menuStyle As Enums.UserDefinedMenuStyle) As Model.Menu.UserDefinedMenu
            Dim objectData As Model.Menu.UserDefinedMenu
            Dim objectDataResult As Model.Menu.UserDefinedMenu
            Dim dr As UserDefinedMenuLoadByObjectAndType
            Try
                dr = New UserDefinedMenuLoadByObjectAndType(UserDefinedMenuLoadByObjectAndType_DR(typeId, nodeType, menuStyle))
                If dr.Read Then
                    objectData = New Model.Menu.UserDefinedMenu(DatabaseProvider)
                    objectData.MenuId = dr.MenuId
                    ' CType does no range check, so an unknown stored integer becomes an undefined
                    ' UserDefinedMenuType value.
                    objectData.Type = CType(dr.Type, Enums.UserDefinedMenuType)
                    objectData.Title = dr.Title
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            objectDataResult = objectData
            Return objectDataResult
        End Function

        ''' <summary>
        ''' Same single-row pattern as LoadByTypeIdAndType, keyed by menu id. It returns Nothing
        ''' when the id is absent.
        ''' </summary>
        Public Overrides Function LoadById(ByVal userDefinedMenuId As Integer) As Model.Menu.UserDefinedMenu
            Dim objectData As Model.Menu.UserDefinedMenu
            Dim dr As UserDefinedMenuLoadById
            Try
                dr = New UserDefinedMenuLoadById(UserDefinedMenuLoadById_DR(userDefinedMenuId))
                If dr.Read Then
                    objectData = New Model.Menu.UserDefinedMenu(DatabaseProvider)
                    objectData.MenuId = dr.MenuId
                    objectData.Type = CType(dr.Type, Enums.UserDefinedMenuType)
                    objectData.Title = dr.Title
                End If
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            Return objectData
        End Function

        ''' <summary>
        ''' The enums are passed to Int parameters as their underlying values. The returned reader
        ''' owns the open connection and closes it when it is closed.
        ''' </summary>
        Private Function UserDefinedMenuLoadByObjectAndType_DR(ByVal typeId As Integer, ByVal nodeType As Enums.NodeType, ByVal menustyle As Enums.UserDefinedMenuStyle) As SqlDataReader
            Dim myCommand As SqlCommand
            Dim myCon As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_LoadByObjectAndNodeType", myCon)
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Parameters.Add("@TypeId", SqlDbType.Int).Value = typeId
            myCommand.Parameters.Add("@NodeType", SqlDbType.Int).Value = nodeType
            myCommand.Parameters.Add("@MenuStyle", SqlDbType.Int).Value = menustyle
            myCon.Open()
            Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        Private Function UserDefinedMenuLoadById_DR(ByVal userDefinedMenuId As Integer) As SqlDataReader
            Dim myCommand As SqlCommand
            Dim myCon As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_LoadById", myCon)
            myCommand.CommandType = CommandType.StoredProcedure
            myCommand.Parameters.Add("@MenuId", SqlDbType.Int).Value = userDefinedMenuId
            myCon.Open()
            Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Collects every menu of the given type and sorts the list by DisplayTitle ascending. An
        ''' empty result gives an empty list. Items are not loaded for these menus.
        ''' </summary>
        Public Overrides Function LoadByType(ByVal type As Enums.UserDefinedMenuType) As GartaNiaObjectList(Of Model.Menu.UserDefinedMenu)
            Dim myList As New GartaNiaObjectList(Of Model.Menu.UserDefinedMenu)
            Dim dr As UserDefinedMenuLoadByType
            Try
                dr = New UserDefinedMenuLoadByType(UserDefinedMenuLoadByType_DR(type))
                Dim objectData As Model.Menu.UserDefinedMenu
                While dr.Read
                    objectData = New Model.Menu.UserDefinedMenu(DatabaseProvider)
                    FillProperties(objectData, dr)
                    myList.Add(objectData)
                End While
            Finally
                If dr IsNot Nothing Then dr.Close()
            End Try
            ' Sorting is skipped for zero or one item, where the order cannot change. Sort takes
            ' the property name as a string, so "DisplayTitle" must stay the name of a property on
            ' UserDefinedMenu.
            If myList IsNot Nothing AndAlso myList.Count > 1 Then myList.Sort("DisplayTitle", System.ComponentModel.ListSortDirection.Ascending)
            Return myList
        End Function


        ''' <summary>
        ''' Only LoadByType uses this overload. The single-row loaders assign the same three fields
        ''' inline, so a new column has to be added in all three places.
        ''' </summary>
        Private Overloads Sub FillProperties(ByVal ObjectData As Model.Menu.UserDefinedMenu, ByVal dr As UserDefinedMenuLoadByType)
            ObjectData.MenuId = dr.MenuId
            ObjectData.Type = CType(dr.Type, Enums.UserDefinedMenuType)
            ObjectData.Title = dr.Title
        End Sub

        Private Function UserDefinedMenuLoadByType_DR(ByVal type As Enums.UserDefinedMenuType) As SqlDataReader
            Dim myCommand As SqlCommand
            Dim myCon As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_LoadByType", myCon)
            myCommand.CommandType = CommandType.StoredProcedure
            ' The type enum is sent as its integer value, the same value FillProperties casts
            ' back.
            myCommand.Parameters.Add("@type", SqlDbType.Int).Value = CInt(type)
            myCon.Open()
            Return myCommand.ExecuteReader(CommandBehavior.CloseConnection)
        End Function


        ''' <summary>
        ''' Writes MenuId, Type and Title through UserDefinedMenu_Save and takes the procedure's
        ''' RETURN status as the menu's id. It writes that id back onto the object before saving the
        ''' items, so SaveList sees the id the database returned. That id is also the function
        ''' result, and exceptions propagate after Finally closes the connection.
        ''' </summary>
        Public Overrides Function Save(ByVal userDefinedMenu As Model.Menu.UserDefinedMenu) As Integer
            Dim myCommand As SqlCommand
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("UserDefinedMenu_Save", myConnection)
            Dim returnVar As Integer
            Try
                With userDefinedMenu
                    myCommand.Parameters.Add("@MenuId", SqlDbType.Int).Value = .MenuId
                    myCommand.Parameters.Add("@Type", SqlDbType.Int).Value = CInt(.Type)
                    myCommand.Parameters.Add("@Title", SqlDbType.NVarChar, 255).Value = .Title
                    myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
                End With
                myCommand.CommandType = CommandType.StoredProcedure
                myConnection.Open()
                myCommand.ExecuteNonQuery()
                returnVar = CType(myCommand.Parameters("@ReturnId").Value, Integer)
                userDefinedMenu.MenuId = returnVar
                ' CType throws InvalidCastException unless the provider's UserDefinedMenuItem is
                ' this namespace's UserDefinedMenuItem type. SaveList receives only the menu, not
                ' this connection.
                CType(DatabaseProvider.UserDefinedMenuItem, UserDefinedMenuItem).SaveList(userDefinedMenu)
            Finally
                myConnection.Close()
            End Try
            Return returnVar
        End Function

        ''' <summary>
        ''' Returns True when Menu_GlobalMenuExists returns a nonzero status. The procedure takes no
        ''' input parameters.
        ''' </summary>
        Public Overrides Function GlobalMenuExists() As Boolean
            Dim myCommand As SqlCommand
            Dim result As Boolean
            Dim myConnection As New SqlConnection(DatabaseProvider.ConnectionString)
            myCommand = New SqlCommand("Menu_GlobalMenuExists", myConnection)

            myCommand.Parameters.Add("@ReturnId", SqlDbType.Int).Direction = ParameterDirection.ReturnValue
            myCommand.CommandType = CommandType.StoredProcedure
            Try
                myConnection.Open()
                myCommand.ExecuteNonQuery()
                myConnection.Close()
                result = CType(myCommand.Parameters.Item("@ReturnId").Value, Boolean)
            Finally
                myConnection.Dispose()
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Takes the first menu of type GlobalMenu returned by
        ''' Model.Menu.UserDefinedMenu.LoadByType and returns Nothing when there is none. The menu's
        ''' items are loaded by parent id into ListItems only when MenuId is positive, so a menu
        ''' with id 0 comes back without them. If several global menus exist, only the first in the
        ''' list is used.
        ''' </summary>
        Public Overrides Function LoadGlobalMenu() As Model.Menu.UserDefinedMenu
            Dim globalMenu As Model.Menu.UserDefinedMenu
            Dim globalMenus = Model.Menu.UserDefinedMenu.LoadByType(DatabaseProvider, Enums.UserDefinedMenuType.GlobalMenu)
            If globalMenus IsNot Nothing AndAlso globalMenus.Count > 0 Then
                globalMenu = globalMenus(0)
                If globalMenu.MenuId > 0 Then
                    globalMenu.ListItems = Model.Menu.UserDefinedMenuItem.LoadByParent(DatabaseProvider, globalMenu.MenuId)
                End If
            End If
            Return globalMenu
        End Function

#End Region

    End Class
End Namespace
